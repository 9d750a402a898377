Imports System.Drawing
Imports System.IO
Imports System.Runtime.ExceptionServices
Imports System.Windows.Forms
Imports SolidEdgeAssembly_PBU
Imports SolidEdgeFramework_PBU

''' <summary>
''' The stand-in host with Teamcenter on: Top.asm holds Shaft.par (two drafts), Plate.par
''' (a draft and a PDF) and Sub.asm, which holds Pin.par (a draft) and Plate.par again.
''' </summary>
Friend Class Sample
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly Tc As New SolidEdgeTCE With {.TeamCenterMode = True}
    Public ReadOnly App As New SolidEdgeFramework_PBU.Application
    Public ReadOnly Top, SubAsm As AssemblyDocument
    Public ReadOnly Shaft, Plate, Pin As PartDocument

    Public Sub New()
        Tc.ServerFolder = Path.Combine(Root, "server")
        Tc.CachePath = Path.Combine(Root, "cache")
        Directory.CreateDirectory(Tc.CachePath)
        Top = New AssemblyDocument(Model("A-1", "Top.asm"))
        SubAsm = New AssemblyDocument(Model("A-2", "Sub.asm"))
        Shaft = New PartDocument(Model("P-1", "Shaft.par", "Shaft.dft", "Shaft2.dft"))
        Plate = New PartDocument(Model("P-2", "Plate.par", "Plate.dft", "Plate.pdf"))
        Pin = New PartDocument(Model("P-3", "Pin.par", "Pin.dft"))
        Shaft.Properties.Add("Custom").Add("Teamcenter-Elementtyp", "Bauteil")
        Plate.Properties.Add("Custom").Add("Teamcenter Item Type", "Kaufteil")
        ' Plate is placed both directly in Top and again inside SubAsm, so a walk of the assembly
        ' tree reaches it twice.
        For Each Placed As Object In {Shaft, Plate, SubAsm}
            Top.Occurrences.Add(New Occurrence(Placed))
        Next
        SubAsm.Occurrences.Add(New Occurrence(Pin))
        SubAsm.Occurrences.Add(New Occurrence(Plate))
        App.SolidEdgeTCE = Tc
        App.ActiveDocument = Top
    End Sub

    ''' <summary>
    ''' Writes each dataset and then the model file itself, each containing the text "server", into
    ''' ServerFolder\ItemID\A, and returns the model's path in the cache; Model("P-3", "Pin.par",
    ''' "Pin.dft") writes P-3\A\Pin.dft and P-3\A\Pin.par and returns CachePath\Pin.par, a file that
    ''' does not yet exist.
    ''' </summary>
    Private Function Model(ByVal ItemID As String, ByVal FileName As String, ByVal ParamArray Datasets() As String) As String
        Directory.CreateDirectory(Path.Combine(Tc.ServerFolder, ItemID, "A"))
        For Each Name As String In Datasets.Concat({FileName})
            File.WriteAllText(Path.Combine(Tc.ServerFolder, ItemID, "A", Name), "server")
        Next
        Return Tc.CachePath & "\" & FileName
    End Function

    ''' <summary>
    ''' Runs the add-in's command as the host does; Act works on the dialog, which is then
    ''' closed.
    ''' </summary>
    Public Sub RunCommand(ByVal Act As Action(Of ModelsAndDrafts))
        Dim AddIn As New AddIn
        Dim Failure As Exception = Nothing
        Dim OnIdle As EventHandler = Nothing

        ' The handler removes itself on its first run, so Act is applied only once; it takes
        ' OpenForms(0) as the dialog, which needs the dialog to be the first open form when the
        ' application first goes idle.
        OnIdle = Sub()
                     RemoveHandler System.Windows.Forms.Application.Idle, OnIdle
                     Dim Dialog As ModelsAndDrafts = System.Windows.Forms.Application.OpenForms(0)
                     Try
                         Act(Dialog)
                     Catch ex As Exception
                         ' The exception is stored rather than thrown, so the dialog still closes
                         ' below and OnCommand can return.
                         Failure = ex
                     End Try
                     Dialog.Close()
                 End Sub
        ' The handler is attached before OnConnection and OnCommand run, so it is already in place
        ' when the application first goes idle.
        AddHandler System.Windows.Forms.Application.Idle, OnIdle
        AddIn.OnConnection(App)
        AddIn.OnCommand()
        ' Rethrowing through ExceptionDispatchInfo keeps the stack trace of the failure raised
        ' inside Act.
        If Failure IsNot Nothing Then ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ''' <summary>
    ''' Each row as "ID|type|model|draft|draft file", with " green" for a row in the cache.
    ''' </summary>
    Public Shared Function Rows(ByVal Dialog As ModelsAndDrafts) As String()
        ' Joins the sub-item texts with "|" in column order and appends " green" only when the
        ' row's BackColor equals LightGreen; a row with cells A, B and C and a green background
        ' gives "A|B|C green".
        Return Dialog.ListView1.Items.Cast(Of ListViewItem).Select(
            Function(Row) String.Join("|", Row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)) &
                          If(Row.BackColor = Color.LightGreen, " green", "")).ToArray
    End Function

    ''' <summary>
    ''' Checks exactly the rows whose model or draft file is one of Names.
    ''' </summary>
    Public Shared Sub Check(ByVal Dialog As ModelsAndDrafts, ByVal ParamArray Names() As String)
        For Each Row As ListViewItem In Dialog.ListView1.Items
            ' Every row is assigned, so rows already checked are cleared when neither their model
            ' (column 2) nor their draft file (column 4) is in Names.
            Row.Checked = Names.Contains(Row.SubItems(2).Text) Or Names.Contains(Row.SubItems(4).Text)
        Next
    End Sub

    Public Function InCache(ByVal FileName As String) As Boolean
        ' Only the top level of the cache folder is checked, by bare file name.
        Return File.Exists(Path.Combine(Tc.CachePath, FileName))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class
