' The host's part, played on the stand-in in stubs/: it makes a Teamcenter server folder and
' an empty PDM cache folder under the temp folder, an assembly open in the host, and runs the
' add-in's command. When the dialog is closed, it prints the open documents and which
' occurrences are visible.
Imports System.IO
Imports SolidEdgeFramework_PBU
Imports SolidEdgeAssembly_PBU

Module Program
    Private Server As String
    Private Cache As String

    Sub Main()
        Dim Root As String = Path.Combine(Path.GetTempPath(), "DraftManagerExample")
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Server = Path.Combine(Root, "server")
        Cache = Path.Combine(Root, "cache")
        Directory.CreateDirectory(Cache)

        Dim Top As New AssemblyDocument(OnServer("ASM-1000", "Maschine.asm", "Maschine.dft"))
        Dim Drive As New AssemblyDocument(OnServer("ASM-1100", "Antrieb.asm", "Antrieb.dft"))
        Dim Shaft As New PartDocument(OnServer("P-2000", "Welle.par", "Welle.dft", "Welle_Detail.dft"))
        Dim Plate As New PartDocument(OnServer("P-2001", "Platte.par"))
        Dim Cover As New PartDocument(OnServer("P-2002", "Deckel.par", "Deckel.dft", "Deckel.pdf"))
        Dim Bearing As New PartDocument(OnServer("P-2003", "Lager.par", "Lager.dft"))
        Dim Screw As New PartDocument(OnServer("N-3000", "Schraube.par")) With {.HardwareFile = True}

        Top.Properties.Add("Custom").Add("Teamcenter-Elementtyp", "Baugruppe")
        Drive.Properties.Add("Custom").Add("Teamcenter-Elementtyp", "Baugruppe")
        Shaft.Properties.Add("Custom").Add("Teamcenter-Elementtyp", "Bauteil")
        Plate.Properties.Add("Custom").Add("Teamcenter-Elementtyp", "Bauteil")
        Cover.Properties.Add("Custom").Add("Teamcenter Item Type", "Bauteil")
        Bearing.Properties.Add("Custom").Add("Teamcenter Item Type", "Kaufteil")
        Screw.Properties.Add("Custom").Add("Teamcenter Item Type", "Normteil")

        For Each Model As Object In {Shaft, Plate, Cover, Screw, Drive}
            Top.Occurrences.Add(New Occurrence(Model))
        Next
        Drive.Occurrences.Add(New Occurrence(Bearing))
        Drive.Occurrences.Add(New Occurrence(Screw))

        Dim App As New Application
        App.SolidEdgeTCE = New SolidEdgeTCE With {.TeamCenterMode = True, .ServerFolder = Server, .CachePath = Cache}
        App.Documents.Add(Top)
        App.ActiveDocument = Top

        Dim AddIn As New DraftManager.AddIn
        AddIn.OnConnection(App)
        AddIn.OnCommand()

        For Each Doc As Object In App.Documents
            Console.WriteLine("open: " & Doc.FullName)
        Next
        For Each Placed As Occurrence In Top.Occurrences
            Console.WriteLine(Placed.OccurrenceFileName & ": " & IIf(Placed.Visible, "visible", "hidden"))
            If Placed.Subassembly Then PrintSubOccurrences(Placed.SubOccurrences, "  ")
        Next
    End Sub

    ''' <summary>
    ''' Puts a model and its datasets into the server folder ItemID/A and returns the model's
    ''' name in the cache, joined with '\' as the host does.
    ''' </summary>
    Private Function OnServer(ByVal ItemID As String, ByVal FileName As String, ByVal ParamArray Datasets() As String) As String
        Dim Folder As String = Path.Combine(Server, ItemID, "A")
        Directory.CreateDirectory(Folder)
        For Each Name As String In Datasets.Concat({FileName})
            File.WriteAllText(Path.Combine(Folder, Name), Name)
        Next
        Return Cache & "\" & FileName
    End Function

    Private Sub PrintSubOccurrences(ByVal Placed As SubOccurrences, ByVal Indent As String)
        For Each Child As SubOccurrence In Placed
            Console.WriteLine(Indent & Child.SubOccurrenceFileName & ": " & IIf(Child.Visible, "visible", "hidden"))
            If Child.Subassembly Then PrintSubOccurrences(Child.SubOccurrences, Indent & "  ")
        Next
    End Sub
End Module
