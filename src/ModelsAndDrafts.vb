' Lists the parts and subassemblies of the active Solid Edge document with their Teamcenter item,
' revision and draft datasets. The user checks rows to download drafts to the PDM cache, to queue
' them in gDraftsToOpen, or to show only the checked parts in the assembly. On load, Init reads
' the Teamcenter state and the cache path, and creates the three sorted lists only when both
' checks pass. ReadAllInfosAndList then runs TraverseOccurrenceTree in FillLists mode, which calls
' FileToLists for each file, and FillListView turns the lists into rows. The buttons later read
' the check marks back by matching row text against the list entries.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO


Partial Public Class ModelsAndDrafts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selects the work TraverseOccurrenceTree does at each node: FillLists reads documents into
    ''' the lists, while ShowParts and HideParts set occurrence visibility from the check marks.
    ''' </summary>
    Private Enum TraverseFunction
        FillLists
        ShowParts
        HideParts
    End Enum

    ''' <summary>
    ''' One entry per model file in m_OccList. AsmLevel is the depth at which the file was first
    ''' reached: 0 for the active document, one more per assembly level below it.
    ''' </summary>
    Private Class ItemInfo
        Public AsmLevel As Integer
        Public ItemID As String
        Public RevID As String
        Public ItemType As String
        Public FullOccFileName As String
        Public OccFileName As String
        Public DatasetName As String
        Public HasDraft As Boolean
        Public IsAssembly As Boolean
        Public HardwareFlag As Boolean
    End Class

    ''' <summary>
    ''' One draft or PDF dataset of an item. FullFileName is the cache folder plus the dataset file
    ''' name. InCache starts as a file-existence test and is set to True after a checkout.
    ''' </summary>
    Private Class ItemFileInfo
        Public ItemID As String
        Public RevID As String
        Public Extension As String
        Public FullFileName As String
        Public FileName As String
        Public DatasetName As String
        Public IsCheckedOut As Integer
        Public InCache As Boolean
    End Class

    ''' <summary>
    ''' Pairs a ListViewItem with a column index so that ArrayList.Sort can order rows by that
    ''' column's text.
    ''' </summary>
    Public Class SortWrapper
        Friend sortItem As ListViewItem
        Friend sortColumn As Integer

        Public Sub New(ByVal Item As ListViewItem, _
                          ByVal iColumn As Integer)
            sortItem = Item
            sortColumn = iColumn
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return sortItem.SubItems(sortColumn).Text
            End Get
        End Property

        Public Class SortComparer
            Implements IComparer

            Dim ascending As Boolean
            Public Sub New(ByVal asc As Boolean)
                ascending = asc
            End Sub

            ''' <summary>
            ''' Compares the subitem texts with String.CompareTo and negates the result for
            ''' descending order. Example: "100/A" against "200/A" gives a negative value, so with
            ''' ascending False the 200 row comes first.
            ''' </summary>
            Public Function Compare(ByVal x As Object, _
                                       ByVal y As Object) As Integer Implements IComparer.Compare
                Dim xItem As SortWrapper = CType(x, SortWrapper) 'gets the objects!
                Dim xText As String = xItem.sortItem.SubItems(xItem.sortColumn).Text
                Dim yItem As SortWrapper = CType(y, SortWrapper)
                Dim yText As String = yItem.sortItem.SubItems(yItem.sortColumn).Text
                Return xText.CompareTo(yText) * IIf(ascending, 1, -1)
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Column header that carries its own sort direction. ListView1_ColumnClick casts every column
    ''' to this type, so all columns must be added as ColHeader, as Init does.
    ''' </summary>
    Public Class ColHeader
        Inherits ColumnHeader

        Public ascending As Boolean

        Public Sub New(ByVal text As String, ByVal width As Integer, ByVal align As HorizontalAlignment, ByVal asc As Boolean)
            Me.Text = text
            Me.Width = width
            Me.TextAlign = align
            Me.ascending = asc
        End Sub
    End Class

    ''' <summary>
    ''' These indices must match the order in which Init adds the columns and the order of the
    ''' string arrays built in FillListView.
    ''' </summary>
    Const LIST_COL_ID As Integer = 0
    Const LIST_COL_TYPE As Integer = 1
    Const LIST_COL_MODELNAME As Integer = 2
    Const LIST_COL_DRAFTNAME As Integer = 3
    Const LIST_COL_DRAFTFILENAME As Integer = 4

    ''' <summary>
    ''' Source of localized texts. It must be set before the form loads, because Init reads it;
    ''' FormClosing sets it back to Nothing.
    ''' </summary>
    Friend MainNLS As NLS

    Private m_SEAppl As SolidEdgeFramework_PBU.Application
    Private m_SECommand As SolidEdgeFramework_PBU.Command
    Private SelectedButton As Integer
    Private TopDelta As Integer = 0
    Private LeftDelta As Integer = 0
    ''' <summary>
    ''' Teamcenter interface taken from the application in Init. It stays Nothing if reading that
    ''' property throws.
    ''' </summary>
    Private m_oTc As SolidEdgeFramework_PBU.SolidEdgeTCE
    ''' <summary>
    ''' Keyed by the lowercased full model path. Key presence is how the traversal avoids reading
    ''' the same file twice.
    ''' </summary>
    Private m_OccList As SortedList(Of String, ItemInfo)
    Private m_DftList As SortedList(Of String, ItemFileInfo)
    Private m_PdfList As SortedList(Of String, ItemFileInfo)
    Private IsTcOn As Boolean
    Private IsUserLoggedIn As Boolean
    ''' <summary>
    ''' PDM cache folder. An empty value is treated as "not logged in", and all draft and PDF cache
    ''' paths are built from it.
    ''' </summary>
    Private sCachePath As String

    Public Property SEAppl() As SolidEdgeFramework_PBU.Application
        Get
            Return m_SEAppl
        End Get
        Set(ByVal Value As SolidEdgeFramework_PBU.Application)
            m_SEAppl = Value
        End Set
    End Property

    Public Property SECmd() As SolidEdgeFramework_PBU.Command
        Get
            Return m_SECommand
        End Get
        Set(ByVal Value As SolidEdgeFramework_PBU.Command)
            If Value Is Nothing Then
                m_SECommand = Nothing
            Else
                m_SECommand = Value
            End If
        End Set
    End Property

#Region "Form Controls"

    ''' <summary>
    ''' Init must run first, because it adds the columns and creates the lists. When Teamcenter is
    ''' off or no cache path was returned, m_OccList stays Nothing, nothing is read, and the buttons
    ''' stay disabled as Init left them. They are enabled only when rows exist and
    ''' ReadAllInfosAndList allowed it. After that, the stored form position and size are restored.
    ''' </summary>
    Private Sub Form_ModelsAndDrafts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Init()


        Dim EnableFunctions As Boolean

        Dim Cnt As Integer = 0
        If m_OccList IsNot Nothing Then
            Cnt = ReadAllInfosAndList(ListView1, ProcessProgress, m_OccList, m_DftList, m_PdfList, EnableFunctions)
        End If

        If Cnt > 0 Then
            cmdOpenDft.Enabled = EnableFunctions
            cmdLoadDft.Enabled = EnableFunctions
        End If

        SetFormMode(Me, m_SEAppl, False, FormFloating, FormLeft, FormTop)
        Me.Width = FormWidth
        Me.Height = FormHeight

        DoResizeForm()

    End Sub

    Private Sub Form_ModelsAndDrafts_FormClosing(ByVal sender As Object, _
                                                 ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                                 Handles MyBase.FormClosing

        ' Stores the window geometry before the settings are saved, so the next Load can restore
        ' it.
        GetCurrentLocation(Me, FormFloating, FormLeft, FormTop)
        FormWidth = Me.Width
        FormHeight = Me.Height
        SaveUserSettings()

        MainNLS = Nothing

        'Important to prevent: "System.Runtime.InteropServices.COMException (0x80004005): Objekt wartet auf Eingabe".
        Try
            ' Any exception, for example when no command object is set, is swallowed so that
            ' closing always continues.
            CType(m_SECommand, SolidEdgeFramework_PBU.DISECommand).Done = True
        Catch ex As Exception
        Finally
        End Try
        m_SEAppl = Nothing

    End Sub

    Private Sub ModelsAndDrafts_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        DoResizeForm()

    End Sub

    ''' <summary>
    ''' Flips the direction stored on the clicked header, then rebuilds the rows in sorted order.
    ''' Init starts every header as ascending True, so the first click on a column sorts it
    ''' descending and the second sorts it ascending.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Dim clickedHeader As ColHeader = CType(ListView1.Columns(e.Column), ColHeader)
        clickedHeader.ascending = Not clickedHeader.ascending 'flip sort order

        Dim lvRange As Integer = ListView1.Items.Count
        ListView1.BeginUpdate() 'update the list as we add items 
        Dim ar As New ArrayList()

        For i As Integer = 0 To lvRange - 1
            ar.Add(New SortWrapper(ListView1.Items(i), e.Column)) 'for each item create a new SortWrapper object and add to ArrayList
        Next
        'sort the ArrayList using a default IComparer implementation
        'SortComparer which is a subclass in SortWrapper

        ar.Sort(0, ar.Count, New SortWrapper.SortComparer(clickedHeader.ascending))
        ' The same item objects are re-added, so check marks and the green cache colour move with
        ' their rows.
        ListView1.Items.Clear()
        For k As Integer = 0 To lvRange - 1
            ListView1.Items.Add(CType(ar.Item(k), SortWrapper).sortItem)
        Next
        ListView1.EndUpdate() 'end update 
    End Sub

    ''' <summary>
    ''' Both buttons are disabled during the work. The list is rebuilt afterwards so that newly
    ''' cached drafts turn green. FillListView creates new rows, so all check marks are cleared.
    ''' </summary>
    Private Sub cmdLoadDft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadDft.Click

        cmdOpenDft.Enabled = False
        cmdLoadDft.Enabled = False

        LoadAllCheckedFilesToCache(ListView1, ProcessProgress, m_DftList, m_oTc)

        FillListView(ListView1, ProcessProgress, m_OccList, m_DftList, m_PdfList)

        cmdOpenDft.Enabled = True
        cmdLoadDft.Enabled = True

    End Sub

    ''' <summary>
    ''' Fills gDraftsToOpen with the cache paths of the checked drafts, downloading any that are not
    ''' cached yet. It then rebuilds the list and marks the command as done.
    ''' </summary>
    Private Sub cmdOpenDft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenDft.Click

        cmdOpenDft.Enabled = False
        cmdLoadDft.Enabled = False

        OpenAllCheckedDrafts(ListView1, ProcessProgress, m_DftList, m_oTc)

        FillListView(ListView1, ProcessProgress, m_OccList, m_DftList, m_PdfList)

        'Important to prevent: "System.Runtime.InteropServices.COMException (0x80004005): Objekt wartet auf Eingabe".
        Try
            CType(m_SECommand, SolidEdgeFramework_PBU.DISECommand).Done = True
        Catch ex As Exception
        Finally
        End Try

    End Sub

    Private Sub cmdShowMarked_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowMarked.Click

        ' Screen updating is off while visibility is set on every occurrence, and it is turned
        ' back on afterwards. With ShowParts, checked models become visible and unchecked ones are
        ' hidden.
        m_SEAppl.ScreenUpdating = False

        ShowAllMarkedParts(ListView1, m_OccList)

        m_SEAppl.ScreenUpdating = True

    End Sub

    Private Sub CmdFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFilter.Click


    End Sub

    Private Sub ListMenuAllOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListMenuAllOn.Click
        Dim i As Integer


        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = True
        Next

    End Sub

    ''' <summary>
    ''' Checks exactly the rows that carry a draft and unchecks the rest, so a following Load or
    ''' Open acts on every listed draft.
    ''' </summary>
    Private Sub ListMenuAllDftOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListMenuAllDftOn.Click
        Dim i As Integer


        For i = 0 To ListView1.Items.Count - 1
            ' The draft file name is empty on rows without a draft, so those rows are unchecked.
            If ListView1.Items(i).SubItems(LIST_COL_DRAFTFILENAME).Text <> "" Then
                ListView1.Items(i).Checked = True
            Else
                ListView1.Items(i).Checked = False
            End If
        Next

    End Sub

    Private Sub ListMenuAllOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListMenuAllOff.Click
        Dim i As Integer


        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = False
        Next

    End Sub

    Private Sub ListMenuToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListMenuToggle.Click
        Dim i As Integer


        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(i).Checked = Not ListView1.Items(i).Checked
        Next

    End Sub

#End Region

#Region "Form Functions"

    ''' <summary>
    ''' Clears the control and all three lists, then reads the active document again. The progress
    ''' range 0..1 only makes the bar visible while the work runs. A draft document as the active
    ''' document gives 0 and leaves the list empty. The return value is the number of models read,
    ''' not the number of rows.
    ''' </summary>
    Private Function ReadAllInfosAndList(ByRef ListV As System.Windows.Forms.ListView, _
                                    ByRef Progress As System.Windows.Forms.ToolStripProgressBar, _
                                    ByRef OccList As SortedList(Of String, ItemInfo), _
                                    ByRef DftList As SortedList(Of String, ItemFileInfo), _
                                    ByRef PdfList As SortedList(Of String, ItemFileInfo), _
                                    ByRef EnableFunctions As Boolean) As Integer

        Dim Cnt As Integer
        Dim oActiveDoc As Object = Nothing

        oActiveDoc = m_SEAppl.ActiveDocument

        ' clear control and itemList
        ListV.Items.Clear()
        OccList.Clear()
        DftList.Clear()
        PdfList.Clear()

        Progress.Minimum = 0
        Progress.Maximum = 1
        Progress.Value = 0
        Progress.Visible = True

        EnableFunctions = False

        If oActiveDoc.Type = SolidEdgeFramework_PBU.DocumentTypeConstants.igDraftDocument Then
            Cnt = 0
        Else
            ' VisitEachNode False makes the traversal read each file only once, however often it
            ' is used in the assembly.
            Cnt = TraverseOccurrenceTree(ModelsAndDrafts.TraverseFunction.FillLists, False, 0, oActiveDoc, Nothing, OccList, DftList, PdfList, ProcessProgress)
        End If

        If Cnt > 0 Then
            ' The functions are enabled only when rows exist and the active document is not
            ' in-place activated.
            If Not oActiveDoc.InPlaceActivated Then
                EnableFunctions = True
            End If

            FillListView(ListV, ProcessProgress, OccList, DftList, PdfList)
        End If

        ReleaseCOM(oActiveDoc)
        Progress.Visible = False

        Return Cnt

    End Function

    ''' <summary>
    ''' Sets visibility on every occurrence of the active assembly from the check marks.
    ''' VisitEachNode True makes repeated uses of a file each get their visibility set. Any
    ''' exception raised here is swallowed.
    ''' </summary>
    Private Sub ShowAllMarkedParts(ByRef ListV As System.Windows.Forms.ListView, _
                                   ByRef OccList As SortedList(Of String, ItemInfo))

        Dim oAsmDoc As SolidEdgeAssembly_PBU.AssemblyDocument = Nothing

        Try

            oAsmDoc = CType(m_SEAppl.ActiveDocument, SolidEdgeAssembly_PBU.AssemblyDocument)

            If oAsmDoc.Type = SolidEdgeFramework_PBU.DocumentTypeConstants.igAssemblyDocument Then
                TraverseOccurrenceTree(ModelsAndDrafts.TraverseFunction.ShowParts, True, 0, oAsmDoc, Nothing, OccList, Nothing, Nothing, ProcessProgress)
            End If

        Catch ex As Exception

        Finally

        End Try

        ReleaseCOM(oAsmDoc)

    End Sub

    ''' <summary>
    ''' Walks the assembly tree in one of two ways. With oModelDoc set, it iterates that document's
    ''' Occurrences. With only oAsmOcc set, it iterates that occurrence's SubOccurrences. FillLists
    ''' always goes down through the occurrence documents, while ShowParts and HideParts go down
    ''' through the occurrences themselves. The recursive calls and FileToLists use the m_ fields
    ''' rather than the list parameters, so callers must pass those same fields.
    ''' </summary>
    Private Function TraverseOccurrenceTree(ByVal ExcecuteFunction As TraverseFunction, _
                                               ByVal VisitEachNode As Boolean, _
                                               ByVal Level As Integer, _
                                               ByRef oModelDoc As Object, _
                                               ByRef oAsmOcc As Object, _
                                               ByRef OccList As SortedList(Of String, ItemInfo), _
                                               ByRef DftList As SortedList(Of String, ItemFileInfo), _
                                               ByRef PdfList As SortedList(Of String, ItemFileInfo), _
                                               ByRef Progress As System.Windows.Forms.ToolStripProgressBar) As Integer

        Dim oAssemblyDoc As SolidEdgeAssembly_PBU.AssemblyDocument = Nothing
        Dim ThisAssmDoc As SolidEdgeAssembly_PBU.AssemblyDocument = Nothing
        Dim IsAssemblyDoc As Boolean = False
        Dim ThisOccurrences As SolidEdgeAssembly_PBU.Occurrences = Nothing
        Dim ThisOccurrence As SolidEdgeAssembly_PBU.Occurrence = Nothing
        Dim SubOccurrences As SolidEdgeAssembly_PBU.SubOccurrences = Nothing
        Dim SubOccurrence As SolidEdgeAssembly_PBU.SubOccurrence = Nothing
        Dim DoThis As Boolean
        Dim ThisFilePath As String

        Try
            Try
                ' A non-assembly document makes the cast throw. The inner Catch then leaves
                ' oAssemblyDoc Nothing and IsAssemblyDoc False, because the flag is set only after
                ' the cast succeeds.
                If Not oModelDoc Is Nothing Then
                    oAssemblyDoc = CType(oModelDoc, SolidEdgeAssembly_PBU.AssemblyDocument)
                    IsAssemblyDoc = True
                Else
                    ' In occurrence mode, the node counts as an assembly whenever an occurrence
                    ' was passed in.
                    IsAssemblyDoc = Not oAsmOcc Is Nothing
                End If

            Catch ex As Exception

            End Try

            ' In FillLists mode, the node's own file is added first: the root at level 0, and each
            ' subassembly at its parent's level plus 1.
            If ExcecuteFunction = TraverseFunction.FillLists Then

                If oAssemblyDoc IsNot Nothing Then
                    ThisFilePath = oAssemblyDoc.FullName
                Else
                    ThisFilePath = oModelDoc.FullName
                End If

                If Not OccList.ContainsKey(ThisFilePath.ToLower) Then
                    FileToLists(oModelDoc, Level, m_OccList, m_DftList, m_PdfList, ThisFilePath, IsAssemblyDoc, m_oTc, sCachePath)
                End If
            End If

            ' A part document has no occurrences, so control jumps to the cleanup. An active part
            ' document therefore yields exactly one entry.
            If Not oModelDoc Is Nothing Then ' ===========================================  Is Document , do not Is Occurrence 
                If Not IsAssemblyDoc Then
                    GoTo ReleaseAssemblyDoc
                End If

                ' Level is ByVal, so this increment affects only the children of this node: the
                ' root's direct occurrences get level 1.
                Level = Level + 1
                ThisOccurrences = oAssemblyDoc.Occurrences

                For Each ThisOccurrence In ThisOccurrences
                    ' With VisitEachNode False, a file already in OccList is skipped. A part used
                    ' five times is read once, and a subassembly already read is not entered
                    ' again.
                    DoThis = VisitEachNode
                    ThisFilePath = ThisOccurrence.OccurrenceFileName
                    If Not DoThis Then
                        DoThis = Not OccList.ContainsKey(ThisFilePath.ToLower)
                    End If

                    If DoThis Then
                        ' For FillLists, the subassembly's document is fetched and walked in
                        ' document mode. For visibility, the occurrence is passed on so that its
                        ' sub-occurrences are set in the context of this assembly.
                        If ThisOccurrence.Subassembly Then
                            ' traverse deeper for Occurrences
                            If ExcecuteFunction = TraverseFunction.FillLists Then
                                ThisAssmDoc = CType(ThisOccurrence.OccurrenceDocument, SolidEdgeAssembly_PBU.AssemblyDocument)
                                TraverseOccurrenceTree(ExcecuteFunction, VisitEachNode, Level, ThisAssmDoc, Nothing, m_OccList, m_DftList, m_PdfList, Progress)
                                ReleaseCOM(ThisAssmDoc)
                            Else
                                TraverseOccurrenceTree(ExcecuteFunction, VisitEachNode, Level, Nothing, ThisOccurrence, m_OccList, m_DftList, m_PdfList, Progress)
                            End If
                        Else
                            Select Case ExcecuteFunction
                                Case TraverseFunction.FillLists
                                    FileToLists(ThisOccurrence.OccurrenceDocument, Level, m_OccList, m_DftList, m_PdfList, ThisFilePath, False, m_oTc, sCachePath)

                                Case TraverseFunction.ShowParts, TraverseFunction.HideParts
                                    ShowHide(ListView1, ThisOccurrence, ExcecuteFunction = TraverseFunction.ShowParts, m_OccList)
                            End Select
                        End If
                    End If
                    ReleaseCOM(ThisOccurrence)
                Next

                ReleaseCOM(ThisOccurrences)

            Else ' ======================================= Is Occurrence


                ' Occurrence mode handles only ShowParts and HideParts. FillLists does nothing in
                ' this branch.
                If Not oAsmOcc Is Nothing Then
                    Level = Level + 1
                    ' Read late-bound, so the same call serves both Occurrence and SubOccurrence
                    ' objects passed in as oAsmOcc.
                    SubOccurrences = oAsmOcc.SubOccurrences()

                    For Each SubOccurrence In SubOccurrences
                        DoThis = VisitEachNode
                        ThisFilePath = SubOccurrence.SubOccurrenceFileName
                        If Not DoThis Then
                            DoThis = Not OccList.ContainsKey(ThisFilePath.ToLower)
                        End If

                        If DoThis Then
                            If SubOccurrence.Subassembly Then
                                Select Case ExcecuteFunction
                                    Case TraverseFunction.ShowParts, TraverseFunction.HideParts
                                        TraverseOccurrenceTree(ExcecuteFunction, VisitEachNode, Level, Nothing, SubOccurrence, m_OccList, m_DftList, m_PdfList, Progress)
                                End Select
                            Else
                                Select Case ExcecuteFunction
                                    Case TraverseFunction.ShowParts, TraverseFunction.HideParts
                                        ShowHide(ListView1, SubOccurrence, ExcecuteFunction = TraverseFunction.ShowParts, m_OccList)
                                End Select
                            End If
                        End If
                        ReleaseCOM(SubOccurrence)
                    Next

                    ReleaseCOM(SubOccurrences)
                End If
            End If

        Catch ex As Exception

        End Try


ReleaseAssemblyDoc:

        oAssemblyDoc = Nothing

        ' Returns the size of the whole shared list, not a count for this node. Only the root
        ' call's value is used.
        Return OccList.Count

    End Function


    ''' <summary>
    ''' Builds the ItemInfo for one file, asks Teamcenter for its item, revision, dataset name and
    ''' dataset file list, and sorts those dataset names into the draft and PDF lists by their
    ''' ending. Any exception ends the work for this file silently.
    ''' </summary>
    Private Sub FileToLists(ByRef ThisDoc As Object, _
                            ByVal Level As Integer, _
                            ByRef OccList As SortedList(Of String, ItemInfo), _
                            ByRef DftList As SortedList(Of String, ItemFileInfo), _
                            ByRef PdfList As SortedList(Of String, ItemFileInfo), _
                            ByVal ModelFilePath As String, _
                            ByVal IsAsm As Boolean, _
                            ByVal oTC As SolidEdgeFramework_PBU.SolidEdgeTCE, _
                            ByVal Cache As String)

        Dim ThisItem As ItemInfo = Nothing
        Dim DftInfo As ItemFileInfo = Nothing
        Dim CacheInfo As FileInfo = Nothing
        Dim Datasets As Object = Nothing
        Dim NumDatasets As Long
        Dim ii As Long
        Dim Name As String

        Try

            ThisItem = New ItemInfo

            With ThisItem
                .AsmLevel = Level
                .IsAssembly = IsAsm
                If IsAsm Then
                    .HardwareFlag = False
                Else
                    Try
                        ' Read late-bound. Documents without this property throw, and the flag
                        ' keeps its default of False.
                        .HardwareFlag = ThisDoc.HardwareFile
                    Catch ex As Exception
                        'No Hardwarepart
                    End Try
                End If

                .FullOccFileName = ModelFilePath

                .OccFileName = GetFilenameFromPath(ModelFilePath)
                ' The item ID, revision and dataset name are returned through ByRef arguments
                ' straight into the ItemInfo fields.
                oTC.GetDocumentUID(ModelFilePath, .ItemID, .RevID)
                oTC.GetDatasetNameFromCookie(.FullOccFileName, .DatasetName)
                .ItemType = GetTCItemTypeFromProperties(ThisDoc)
                ' Fills Datasets with the dataset file names and NumDatasets with their count, and
                ' the loop below runs NumDatasets times.
                oTC.GetListOfFilesFromTeamcenterServer(.ItemID, .RevID, Datasets, NumDatasets)
            End With

            ' A duplicate lowercase path throws here, so neither this entry nor its datasets are
            ' added. The callers test ContainsKey first to avoid that.
            OccList.Add(ModelFilePath.ToLower, ThisItem)

            For ii = 0 To NumDatasets - 1
                ' The match is case-insensitive and tests only the last three letters, so
                ' "Housing.DFT" counts as a draft.
                If Datasets(ii).ToString.ToLower.EndsWith("dft") Then
                    ThisItem.HasDraft = True
                    Name = Datasets(ii).ToString
                    DftInfo = New ItemFileInfo
                    With DftInfo
                        .ItemID = ThisItem.ItemID
                        .RevID = ThisItem.RevID
                        .Extension = "dft"

                        ' Built from sCachePath. The Cache argument carries the same value from
                        ' TraverseOccurrenceTree.
                        .FullFileName = sCachePath & "\" & Name
                        .FileName = Name
                        CacheInfo = New System.IO.FileInfo(.FullFileName)
                        ' Marks whether the draft is already present in the cache when the list is
                        ' read; FillListView shows such rows in green.
                        .InCache = CacheInfo.Exists


                        oTC.GetDatasetNameFromCookie(.FullFileName, .DatasetName)


                        .IsCheckedOut = oTC.IsTeamCenterFileCheckedOut(.FullFileName)

                    End With
                    ' Keys have the form "ItemID/RevID/DatasetFileName". The SortedList keeps all
                    ' drafts of one item next to each other, and FillListView finds them by the
                    ' "ItemID/RevID/" prefix. A duplicate key throws and, through the outer Try,
                    ' ends the reading of this file's datasets.
                    DftList.Add(ThisItem.ItemID & "/" & ThisItem.RevID & "/" & Name, DftInfo)

                Else
                    ' PDF entries get no cache or checkout state, only their names and dataset
                    ' name.
                    If Datasets(ii).ToString.ToLower.EndsWith("pdf") Then
                        Name = Datasets(ii).ToString
                        DftInfo = New ItemFileInfo
                        With DftInfo
                            .ItemID = ThisItem.ItemID
                            .RevID = ThisItem.RevID
                            .Extension = "pdf"
                            .FullFileName = sCachePath & "\" & Name
                            .FileName = Name

                            oTC.GetDatasetNameFromCookie(.FullFileName, .DatasetName)

                        End With
                        PdfList.Add(ThisItem.ItemID & "/" & ThisItem.RevID & "/" & Name, DftInfo)

                    End If
                End If

            Next
            Datasets = Nothing

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the occurrence's file in OccList and finds its row. A checked row gets Visible =
    ''' DoShow and an unchecked one gets the opposite. Files missing from OccList keep their
    ''' visibility. When a model has several draft rows, only the first matching row in the current
    ''' order decides.
    ''' </summary>
    Private Sub ShowHide(ByRef ListV As ListView, _
                         ByVal ThisOccurrence As SolidEdgeAssembly_PBU.Occurrence, _
                         ByVal DoShow As Boolean, _
                         ByRef OccList As SortedList(Of String, ItemInfo))

        Dim itemInfo As ItemInfo = Nothing

        If OccList.TryGetValue(ThisOccurrence.OccurrenceFileName.ToLower, itemInfo) Then
            With itemInfo
                If IsModelLineChecked(ListV, .ItemID, .RevID, .OccFileName) Then
                    ThisOccurrence.Visible = DoShow
                Else
                    ThisOccurrence.Visible = Not DoShow
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Same rule as the Occurrence overload, keyed by SubOccurrenceFileName.
    ''' </summary>
    Private Sub ShowHide(ByRef ListV As ListView, _
                         ByVal ThisOccurrence As SolidEdgeAssembly_PBU.SubOccurrence, _
                         ByVal DoShow As Boolean, _
                         ByRef OccList As SortedList(Of String, ItemInfo))

        Dim itemInfo As ItemInfo = Nothing

        If OccList.TryGetValue(ThisOccurrence.SubOccurrenceFileName.ToLower, itemInfo) Then
            With itemInfo
                If IsModelLineChecked(ListV, .ItemID, .RevID, .OccFileName) Then
                    ThisOccurrence.Visible = DoShow
                Else
                    ThisOccurrence.Visible = Not DoShow
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Builds the rows from the lists. Models come in OccList key order, that is, by lowercase
    ''' path. Each model gets one row per draft whose key starts with its ID, or one row with empty
    ''' draft columns when it has none. The finished list is then sorted ascending by the ID column.
    ''' </summary>
    Private Sub FillListView(ByRef ListV As System.Windows.Forms.ListView, _
                        ByRef Progress As System.Windows.Forms.ToolStripProgressBar, _
                        ByRef OccList As SortedList(Of String, ItemInfo), _
                        ByRef DftList As SortedList(Of String, ItemFileInfo), _
                        ByRef PdfList As SortedList(Of String, ItemFileInfo))

        Dim Id As String
        Dim ItemType As String
        Dim ModelName As String
        Dim DraftName As String
        Dim DraftFileName As String
        Dim HasDraft As Boolean
        Dim ThisItem As ItemInfo
        Dim ThisListItem As ListViewItem
        Dim lvRange As Integer
        Dim ar As ArrayList
        Dim k As Integer
        Dim ii, jj As Integer

        ListV.Items.Clear()

        For Each ThisItem In OccList.Values

            With ThisItem

                ' A True result from FilterThisElement drops all rows of this model.
                If FilterThisElement(ThisItem) Then Continue For

                Id = .ItemID & "/" & .RevID
                ItemType = .ItemType
                ModelName = .OccFileName

                DraftName = ""
                DraftFileName = ""
                HasDraft = False

                For ii = 0 To DftList.Count - 1
                    ' The trailing slash in the prefix keeps item "100" revision "A" from matching
                    ' keys of revision "AB". Every DftList key is scanned for each model. Example:
                    ' item 100/A with drafts a.dft and b.dft gives two rows, both showing the same
                    ' model name.
                    If DftList.Keys(ii).StartsWith(Id & "/") Then
                        DraftName = DftList.Values(ii).DatasetName
                        DraftFileName = DftList.Values(ii).FileName
                        HasDraft = True
                        ThisListItem = ListV.Items.Add(New ListViewItem( _
                                                          New String() {Id, _
                                                                        ItemType, _
                                                                        ModelName, _
                                                                        DraftName, _
                                                                        DraftFileName}))

                        If DftList.Values(ii).InCache Then
                            ThisListItem.BackColor = Color.LightGreen
                        End If

                    End If
                Next

                If Not HasDraft Then
                    ListV.Items.Add(New ListViewItem( _
                                    New String() {Id, _
                                                  ItemType, _
                                                  ModelName, _
                                                  DraftName, _
                                                  DraftFileName}))
                End If

            End With

        Next

        lvRange = ListV.Items.Count

        ListV.BeginUpdate()

        ar = New ArrayList()

        For jj = 0 To lvRange - 1
            ar.Add(New SortWrapper(ListV.Items(jj), LIST_COL_ID))
        Next

        ' The ColHeader direction flags are not changed here, so the next click on the ID column
        ' still flips True to False and sorts descending.
        ar.Sort(0, ar.Count, New SortWrapper.SortComparer(True))

        ListV.Items.Clear()

        For k = 0 To lvRange - 1
            ListV.Items.Add(CType(ar.Item(k), SortWrapper).sortItem)
        Next

        ListV.EndUpdate()

    End Sub


    ''' <summary>
    ''' Walks the drafts in key order and checks out each one whose row is checked and which is not
    ''' yet cached. ItemFileInfo is a class, so setting InCache inside the With changes the object
    ''' stored in the list. There is no Try here, so an exception from the checkout leaves the loop
    ''' and reaches the click handler.
    ''' </summary>
    Private Sub LoadAllCheckedFilesToCache(ByRef ListV As System.Windows.Forms.ListView, _
                                           ByRef Progress As System.Windows.Forms.ToolStripProgressBar, _
                                           ByRef DftList As SortedList(Of String, ItemFileInfo), _
                                           ByVal oTC As SolidEdgeFramework_PBU.SolidEdgeTCE)

        Progress.Minimum = 0
        ' With no drafts, Maximum is 0 and the loop does not run. Otherwise Value ends at Maximum
        ' on the last draft.
        Progress.Maximum = DftList.Count
        Progress.Visible = True
        For ii As Integer = 0 To DftList.Count - 1
            Progress.Value = ii + 1
            With DftList.Values(ii)
                If IsDraftLineChecked(ListV, .ItemID, .RevID, .FileName) Then
                    If Not .InCache Then
                        oTC.CheckOutDocumentsFromTeamCenterServer(.ItemID, .RevID, True, .FileName, CType(1, SolidEdgeFramework_PBU.DocumentDownloadLevel))
                        .InCache = True
                    End If
                End If
            End With
        Next
        Progress.Visible = False

    End Sub

    ''' <summary>
    ''' Same selection and download as LoadAllCheckedFilesToCache. It also records the cache path of
    ''' every checked draft, in DftList key order, whether or not it was downloaded in this run.
    ''' </summary>
    Private Sub OpenAllCheckedDrafts(ByVal ListV As System.Windows.Forms.ListView, _
                                     ByRef Progress As System.Windows.Forms.ToolStripProgressBar, _
                                     ByRef DftList As SortedList(Of String, ItemFileInfo), _
                                     ByVal oTC As SolidEdgeFramework_PBU.SolidEdgeTCE)

        Progress.Minimum = 0
        Progress.Maximum = DftList.Count
        Progress.Visible = True
        ' Cleared first so that only this run's choice is queued.
        gDraftsToOpen.Clear()

        For ii As Integer = 0 To DftList.Count - 1
            Progress.Value = ii + 1
            With DftList.Values(ii)
                If IsDraftLineChecked(ListV, .ItemID, .RevID, .FileName) Then
                    If Not .InCache Then
                        oTC.CheckOutDocumentsFromTeamCenterServer(.ItemID, .RevID, True, .FileName, CType(1, SolidEdgeFramework_PBU.DocumentDownloadLevel))
                        .InCache = True
                    End If
                    gDraftsToOpen.Add(.FullFileName)
                End If
            End With
        Next
        Progress.Visible = False

    End Sub

#Region "Resource handling"

   ''' <summary>
   ''' Searches the rows in order and returns the check state of the first row whose ID column
   ''' equals "Id/Rev" and whose model column equals Filename. It returns False when no row matches,
   ''' for example for models left out by FilterThisElement.
   ''' </summary>
   Private Function IsModelLineChecked(ByRef ListV As ListView, ByVal Id As String, ByVal Rev As String, ByVal Filename As String) As Boolean
        Dim R As Boolean

        R = False

        For ii As Integer = 0 To ListV.Items.Count - 1
            If ListV.Items(ii).SubItems(LIST_COL_ID).Text = Id & "/" & Rev And _
                ListV.Items(ii).SubItems(LIST_COL_MODELNAME).Text = Filename Then
                R = ListV.Items(ii).Checked
                Exit For
            End If
        Next

        Return R

    End Function


    ''' <summary>
    ''' Matches on the draft file name column. Rows without a draft have empty text there, so a
    ''' draft name never matches them.
    ''' </summary>
    Private Function IsDraftLineChecked(ByRef ListV As ListView, ByVal Id As String, ByVal Rev As String, ByVal DftFilename As String) As Boolean
        Dim R As Boolean

        R = False

        For ii As Integer = 0 To ListV.Items.Count - 1
            If ListV.Items(ii).SubItems(LIST_COL_ID).Text = Id & "/" & Rev And _
                ListV.Items(ii).SubItems(LIST_COL_DRAFTFILENAME).Text = DftFilename Then
                R = ListV.Items(ii).Checked
                Exit For
            End If
        Next

        Return R

    End Function

#End Region

    ''' <summary>
    ''' Sets up the localized texts and the columns, then checks Teamcenter. The lists are created
    ''' only when Teamcenter is on and a cache path came back, or when reading that path threw, so
    ''' Load finds m_OccList Nothing in the other cases.
    ''' </summary>
    Private Sub Init()

        StatusInfo.Text = ""
        cmdOpenDft.Enabled = False
        cmdLoadDft.Enabled = False

        Dim Dummy As Integer

        ' GetNLString's second output goes into Dummy and is not used.
        Me.Text = MainNLS.GetNLString("Cmd1.FormTitle", Dummy)

        ListView1.View = View.Details

        ' Every column starts as ascending True; the order of the calls defines the LIST_COL_
        ' indices.
        ListView1.Columns.Add(New ColHeader(MainNLS.GetNLString("Cmd1.ListCol" & CStr(LIST_COL_ID), Dummy), 110, HorizontalAlignment.Left, True))
        ListView1.Columns.Add(New ColHeader(MainNLS.GetNLString("Cmd1.ListCol" & CStr(LIST_COL_TYPE), Dummy), 110, HorizontalAlignment.Left, True))
        ListView1.Columns.Add(New ColHeader(MainNLS.GetNLString("Cmd1.ListCol" & CStr(LIST_COL_MODELNAME), Dummy), 130, HorizontalAlignment.Left, True))
        ListView1.Columns.Add(New ColHeader(MainNLS.GetNLString("Cmd1.ListCol" & CStr(LIST_COL_DRAFTNAME), Dummy), 120, HorizontalAlignment.Left, True))
        ListView1.Columns.Add(New ColHeader(MainNLS.GetNLString("Cmd1.ListCol" & CStr(LIST_COL_DRAFTFILENAME), Dummy), 120, HorizontalAlignment.Left, True))

        ContextMenuStrip1.Items.Item("ListMenuAllOn").Text = MainNLS.GetNLString("Cmd1.CtxMenuListSelectAll", Dummy)

        ContextMenuStrip1.Items.Item("ListMenuAllDftOn").Text = MainNLS.GetNLString("Cmd1.CtxMenuListSelectDft", Dummy)
        ContextMenuStrip1.Items.Item("ListMenuAllOff").Text = MainNLS.GetNLString("Cmd1.CtxMenuListUnselectAll", Dummy)
        ContextMenuStrip1.Items.Item("ListMenuToggle").Text = MainNLS.GetNLString("Cmd1.CtxMenuListSelectToggle", Dummy)

        ToolTip1.SetToolTip(cmdOpenDft, MainNLS.GetNLString("Cmd1.TTipOpen", Dummy))
        ToolTip1.SetToolTip(cmdLoadDft, MainNLS.GetNLString("Cmd1.TTipLoad", Dummy))
        ToolTip1.SetToolTip(cmdShowMarked, MainNLS.GetNLString("Cmd1.TTipShowOnly", Dummy))
        ToolTip1.SetToolTip(CmdFilter, MainNLS.GetNLString("Cmd1.TTipFilter", Dummy))

        'More specifics about Teamcenter-Status


        IsTcOn = False
        IsUserLoggedIn = False

        Try
            m_oTc = m_SEAppl.SolidEdgeTCE

            ' If this call or reading SolidEdgeTCE throws, IsTcOn stays False and the status shows
            ' OFF.
            m_oTc.GetTeamCenterMode(IsTcOn)
        Catch ex As Exception
        End Try

        StatusInfo.Text = "Teamcenter " & IIf(IsTcOn, "ON", "OFF")

        If Not IsTcOn Then
            Exit Sub
        End If

        Try

            m_oTc.GetPDMCachePath(sCachePath)

            ' An empty cache path counts as "not logged in". That status text is fixed, not taken
            ' from MainNLS, and the lists are not created.
            If sCachePath = "" Then
                IsUserLoggedIn = False
                StatusInfo.Text = "nicht angemeldet"
                Exit Sub
            Else
                IsUserLoggedIn = True
            End If

        Catch ex As Exception
            'Some TC-Status checking failed
        End Try

        If m_OccList Is Nothing Then
            m_OccList = New SortedList(Of String, ItemInfo)
        End If

        If m_DftList Is Nothing Then
            m_DftList = New SortedList(Of String, ItemFileInfo)
        End If

        If m_PdfList Is Nothing Then
            m_PdfList = New SortedList(Of String, ItemFileInfo)
        End If

    End Sub

    Private Sub DoResizeForm()

        ' Keeps the status label at 60 percent of the strip width. Example: a strip 500 wide gives
        ' a label width of 300. Option Strict Off lets the Double result go into the Integer
        ' property.
        StatusInfo.Width = StatusStrip1.Width * 0.6

    End Sub

#Region "File"

    Private Function GetFilenameFromPath(ByVal FullPath As String) As String
        Dim DirOnly As String = ""
        Dim FileOnly As String = ""

        SplitFullPath(FullPath, DirOnly, FileOnly)

        Return FileOnly

    End Function

    ''' <summary>
    ''' InStrRev gives the 1-based position of the last backslash, so, used as a 0-based index, it
    ''' splits just after that backslash. Example: "C:\a\b.par" gives p = 5, DirOnly "C:\a\" and
    ''' FileOnly "b.par". With no backslash, the whole string is the file name.
    ''' </summary>
    Private Sub SplitFullPath(ByVal FullPath As String, ByRef DirOnly As String, ByRef FileOnly As String)
        Dim p As Integer
        p = InStrRev(FullPath, "\")
        If p = 0 Then
            DirOnly = ""
            FileOnly = FullPath
        Else
            DirOnly = FullPath.Substring(0, p)
            FileOnly = FullPath.Substring(p)
        End If

    End Sub


#End Region

#Region "Properties"

    ''' <summary>
    ''' Reads the item type from a custom property, trying the German property name first and the
    ''' English one when the first result is empty. It returns an empty string when neither gives a
    ''' value.
    ''' </summary>
    Private Function GetTCItemTypeFromProperties(ByRef ThisDoc As Object) As String

        Dim RetString As String

        RetString = GetDocPropertyByName(ThisDoc, "Custom", "Teamcenter-Elementtyp")

        If RetString = "" Then
            RetString = GetDocPropertyByName(ThisDoc, "Custom", "Teamcenter Item Type")
        End If

        Return RetString

    End Function

#End Region

    ''' <summary>
    ''' Returns False for every item, so FillListView lists every model in OccList.
    ''' </summary>
    Private Function FilterThisElement(ByRef ThisElement As ItemInfo) As Boolean

        Dim Filter As Boolean


        Filter = False

        Return Filter

    End Function

#End Region

End Class
