Imports SolidEdgeFramework_PBU
Imports Xunit

Public Class PropertyTests

    ''' <summary>
    ''' A part whose summary set holds Title, Subject and Autor (IDs 2 to 4) and an empty custom
    ''' set.
    ''' </summary>
    Private Shared Function NewPart() As PartDocument
        Dim Part As New PartDocument("C:\cache\Shaft.par")
        With Part.Properties.Add("SummaryInformation")
            .Add("Title", "Welle")
            .Add("Subject", "Antrieb")
            .Add("Autor", "Meier")
        End With
        Part.Properties.Add("Custom")
        Return Part
    End Function

    <Fact>
    Public Sub Properties_are_read_by_name_and_ID_and_custom_ones_written_tested_and_deleted()
        Dim Part As Object = NewPart()
        Dim Name As String = ""

        Assert.Equal("Antrieb", GetDocPropertyByName(Part, SUMMARY_COLLECTION, "Subject"))
        Assert.Equal("Meier", GetDocPropertyByID(Part, epbuFileProperties.sePropsAuthor, Name))
        ' The ID lookup also returns the stored name through the ByRef argument, here the German
        ' "Autor".
        Assert.Equal("Autor", Name)

        Assert.True(SetDocCustomProperty(Part, "Werkstoff", "S235"))
        Assert.Equal("S235", GetDocCustomProperty(Part, "Werkstoff"))
        Assert.True(TestDocCustomPropertyExists(Part, "Werkstoff"))
        ' A leading '!' on the name asks for the property to be deleted.
        DeleteDocCustomProperty(Part, "!Werkstoff")
        Assert.False(TestDocCustomPropertyExists(Part, "Werkstoff"))
    End Sub

    <Fact>
    Public Sub A_name_is_retried_in_the_other_language_and_an_unknown_ID_is_rejected()
        Dim Part As Object = NewPart()
        Dim Name As String = "old"

        ' Neither "Titel" nor "Author" is stored, so each is found under its name in the other
        ' language.
        Assert.Equal("Welle", GetDocPropertyByName(Part, SUMMARY_COLLECTION, "Titel"))
        Assert.Equal("Meier", GetDocPropertyByName(Part, SUMMARY_COLLECTION, "Author"))
        Assert.Throws(Of ArgumentException)(Function() GetDocPropertyByID(Part, CType(99, epbuFileProperties), Name))
        ' Name, which started as "old", is cleared even though the call throws.
        Assert.Equal("", Name)
    End Sub

    <Fact>
    Public Sub Writing_a_custom_property_creates_retypes_updates_or_deletes_it()
        Dim Part As Object = NewPart()
        Dim Custom As Properties = Part.Properties.Item(CUSTOM_COLLECTION)

        Assert.True(SetDocCustomProperty(Part, "Anzahl", "5"))
        Assert.Equal(SE_Proptype_String, Custom.Item("Anzahl").Type)
        Assert.True(SetDocCustomProperty(Part, "Anzahl", 5))
        Assert.Equal(SE_Proptype_Long, Custom.Item("Anzahl").Type)
        Assert.True(Custom.Saved)
        Assert.True(SetDocCustomProperty(Part, "Anzahl", 7))
        Assert.Equal(7, Custom.Item("Anzahl").Value)
        Assert.True(SetDocCustomProperty(Part, "Datum", #1/2/2026#))
        Dim Datum As [Property] = Custom.Item("Datum")
        Assert.True(SetDocCustomProperty(Part, "Datum", #1/3/2026#))
        ' The same instance shows that a date is updated in place, not deleted and recreated.
        Assert.Same(Datum, Custom.Item("Datum"))
        Assert.True(SetDocCustomProperty(Part, "!Anzahl", ""))
        Assert.False(TestDocCustomPropertyExists(Part, "Anzahl"))
        ' Deleting a property that is already gone returns False, and so does writing under a
        ' blank name.
        Assert.False(SetDocCustomProperty(Part, "!Anzahl", ""))
        Assert.False(SetDocCustomProperty(Part, " ", "x"))
    End Sub

End Class
