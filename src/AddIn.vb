''' <summary>
''' The add-in class that the host calls: OnConnection when it loads the add-in, OnCommand
''' for its command, which shows the ModelsAndDrafts dialog and then opens the drafts that
''' the dialog queued.
''' </summary>
Public Class AddIn
    Private m_SEAppl As SolidEdgeFramework_PBU.Application

    Public Sub OnConnection(ByVal Application As SolidEdgeFramework_PBU.Application)
        m_SEAppl = Application
        ReadUserSettings()
    End Sub

    Public Sub OnCommand()
        Using Dialog As New ModelsAndDrafts
            Dialog.MainNLS = New NLS
            Dialog.SEAppl = m_SEAppl
            Dialog.SECmd = m_SEAppl.CreateCommand()
            Dialog.ShowDialog()
        End Using

        For Each DraftFile As String In gDraftsToOpen
            m_SEAppl.Documents.Open(DraftFile)
        Next
        gDraftsToOpen.Clear()
    End Sub
End Class

Module AddInGlobals
    ''' <summary>
    ''' The drafts that the dialog's Open button queues, opened once the dialog has closed.
    ''' </summary>
    Friend gDraftsToOpen As New List(Of String)
End Module
