''' <summary>
''' Tools shared by the add-in's modules.
''' </summary>
Module ToolBase
    Friend g_logging As New Logging
End Module

''' <summary>
''' Writes the log through System.Diagnostics.Trace, each IndentLog indenting what follows
''' until its UnindentLog.
''' </summary>
Friend Class Logging
    Public LoggingModule As String

    Public Sub IndentLog()
        Trace.Indent()
    End Sub

    Public Sub UnindentLog()
        Trace.Unindent()
    End Sub

    Public Sub WriteLog(ByVal ModuleName As String, ByVal Level As Integer, ByVal Text As String)
        Trace.WriteLine(Text, ModuleName & " " & CStr(Level))
    End Sub
End Class
