''' <summary>
''' Sends alert text to one fixed chat through the Telegram.Service1 proxy. Each message is prefixed
''' with a source tag, FG or DV, and an error or unlock icon. Every call builds a new proxy, blocks
''' until the service replies and discards the returned string.
''' </summary>
Module TelegramModule

    Dim iTokenID As String = "<telegram-bot-token>"
    Dim iGroupID As String = "<telegram-chat-id>"

    Public iconNG As String = "❌"
    Public iconUnlock As String = "🔑"

    Public Sub sendStickerErrorFG(ByVal AlertMessage As String)
        Dim ws As New Telegram.Service1
        ' For example, "Label mismatch" becomes "FG: ❌ Label mismatch".
        ws.SendTelegramMessage(iTokenID, iGroupID, "FG: " & iconNG & " " & AlertMessage)
    End Sub

    Public Sub sendStickerErrorDV(ByVal AlertMessage As String)
        Dim ws As New Telegram.Service1
        ws.SendTelegramMessage(iTokenID, iGroupID, "DV: " & iconNG & " " & AlertMessage)
    End Sub
    Public Sub sendStickerUnlockFG(ByVal AlertMessage As String)
        Dim ws As New Telegram.Service1
        ' Same format with the unlock icon, giving "FG: 🔑 " followed by the text.
        ws.SendTelegramMessage(iTokenID, iGroupID, "FG: " & iconUnlock & " " & AlertMessage)
    End Sub

    Public Sub sendStickerUnlockDV(ByVal AlertMessage As String)
        Dim ws As New Telegram.Service1
        ws.SendTelegramMessage(iTokenID, iGroupID, "DV: " & iconUnlock & " " & AlertMessage)
    End Sub

End Module
