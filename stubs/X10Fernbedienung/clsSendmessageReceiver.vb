' Stand-in for the host program's receiver window: a hidden window, created at the host's start,
' whose handle other programs send their window messages to. Every message is handed on.
Public Class clsSendmessageReceiver
    Inherits NativeWindow

    Public Shared Event MessageReceived(ByRef m As Message)
    Public Shared hWnd As IntPtr

    Public Sub New()
        CreateHandle(New CreateParams With {.Caption = "clsSendmessageReceiver"})
        hWnd = Handle
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        RaiseEvent MessageReceived(m)
        MyBase.WndProc(m)
    End Sub
End Class
