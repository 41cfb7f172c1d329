' Stand-in for the railway control program: its window, titled RRNSMInput, lists each message from
' WM_USER up as "code <Msg - 1024> wParam <W> lParam <L>" and prints it too. Code 14 with wParam 1
' registers lParam as the window to answer; "send <Msg> <wParam> <lParam>" on standard input
' sends that message there.
Public Class frmRRNSMInput
    Inherits Form

    Private Declare Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wParam As Int32, ByVal lParam As IntPtr) As Int32
    Private Const WM_USER As Integer = 1024
    Private lstMessages As New ListBox With {.Dock = DockStyle.Fill}
    Private ReplyWindow As IntPtr

    Public Sub New()
        Text = "RRNSMInput"
        Enabled = False ' no mouse messages (Mono's own WM_MOUSE_ENTER is WM_USER + 1)
        Controls.Add(lstMessages)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg >= WM_USER Then
            Dim Line As String = "code " & (m.Msg - WM_USER) & " wParam " & m.WParam.ToInt64 & " lParam " & m.LParam.ToInt64
            lstMessages.Items.Add(Line)
            Console.WriteLine(Line)
            If m.Msg = WM_USER + 14 AndAlso m.WParam.ToInt64 = 1 Then ReplyWindow = m.LParam
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub Send(ByVal Line As Object)
        Dim Words() As String = CStr(Line).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If Words.Length = 4 AndAlso Words(0) = "send" Then
            SendMessage(ReplyWindow, CInt(Words(1)), CInt(Words(2)), New IntPtr(CInt(Words(3))))
        End If
    End Sub

    Shared Sub Main()
        Dim Window As New frmRRNSMInput
        Dim UIContext As New WindowsFormsSynchronizationContext
        Dim Reader As New Thread(Sub()
                                     Dim Line As String = Console.ReadLine()
                                     Do Until Line Is Nothing
                                         UIContext.Post(AddressOf Window.Send, Line)
                                         Line = Console.ReadLine()
                                     Loop
                                 End Sub) With {.IsBackground = True}
        Reader.Start()
        Application.Run(Window)
    End Sub
End Class
