Imports System.IO

''' <summary>
''' The dialog's texts, read from the key=value file of German texts beside the add-in.
''' </summary>
Friend Class NLS
    Private Const TEXT_FILE As String = "DraftManager_de.txt"

    Private m_Texts As New Dictionary(Of String, String)

    Public Sub New()
        Dim Folder As String = Path.GetDirectoryName(GetType(NLS).Assembly.Location)
        Dim p As Integer

        For Each Line As String In File.ReadAllLines(Path.Combine(Folder, TEXT_FILE))
            p = Line.IndexOf("="c)
            If p > 0 Then
                m_Texts(Line.Substring(0, p).Trim) = Line.Substring(p + 1).Trim
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the text of Key with Code 0. An unknown key gives Code 1 and the key itself.
    ''' </summary>
    Public Function GetNLString(ByVal Key As String, ByRef Code As Integer) As String
        Dim Text As String = Nothing

        If m_Texts.TryGetValue(Key, Text) Then
            Code = 0
            Return Text
        End If
        Code = 1
        Return Key
    End Function
End Class
