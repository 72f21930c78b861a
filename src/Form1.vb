''' <summary>
''' Start-up menu: Main runs this form's default instance as the application's main form. Each
''' button hides it and shows Form2, Form5 or Form4, so the application keeps running, and only
''' MenuItem1 ends it.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Uses the default instance, so closing that same instance ends Application.Run.
    ''' </summary>
    Shared Sub Main()
        Application.Run(My.Forms.Form1)

    End Sub

    Private Sub btnFG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFG.Click

        Me.Hide()

        Form2.Show()

    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Application.Exit()
    End Sub

    Private Sub btnDV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDV.Click
        Me.Hide()

        Form5.Show()

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()

        Form4.Show()
    End Sub
End Class
