' Stand-in for the host program's plug-in API: the host's services that the plug-in calls
' (messages to the user, asking for a number, stored settings).

Public Module modInfo
    Public Class Info
        ' The host shows this to its user; here it is written to standard output.
        Public Shared Sub Show(ByVal Wichtigkeit As EnumInfowichtigkeit, ByVal Text As String)
            Console.WriteLine(Wichtigkeit.ToString & ": " & Text)
        End Sub
    End Class
End Module

Public Delegate Sub delIntegerResult(ByVal Number As Integer)
Public Delegate Sub delGetNumber(ByVal Title As String, ByVal DefaultValue As String, ByVal Result As delIntegerResult)

Public Module modExchange
    ' Set by the host: asks the user for a number and hands it to Result.
    Public GetNumber As delGetNumber
End Module

Public Class Settings
    ' One "key=value" line a setting, in a file beside this assembly.
    Private Shared ReadOnly FileName As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Settings).Assembly.Location), "X10Settings.txt")

    Private Shared Function Load() As Dictionary(Of String, String)
        Dim Values As New Dictionary(Of String, String)
        If IO.File.Exists(FileName) Then
            For Each Line As String In IO.File.ReadAllLines(FileName)
                Dim Position As Integer = Line.IndexOf("=")
                If Position > -1 Then Values(Line.Substring(0, Position)) = Line.Substring(Position + 1)
            Next
        End If
        Return Values
    End Function

    Public Shared Property Setting(ByVal Key As String) As String
        Get
            Dim Values As Dictionary(Of String, String) = Load()
            If Values.ContainsKey(Key) Then Return Values(Key)
            Return ""
        End Get
        Set(ByVal Value As String)
            Dim Values As Dictionary(Of String, String) = Load()
            Values(Key) = Value
            IO.File.WriteAllLines(FileName, Values.Select(Function(Kv) Kv.Key & "=" & Kv.Value).ToArray)
        End Set
    End Property
End Class
