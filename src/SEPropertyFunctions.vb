' Reads, tests, writes and deletes document properties through the late-bound document's
' Properties member, cast to SolidEdgeFramework_PBU.PropertySets. Built-in properties are found
' either by set name and property name, with a German/English name table as a second try, or by an
' enum member that the code maps to a fixed set index and property ID. Custom properties live in
' the "Custom" set, where a leading "!" on a name is stripped for reading and deleting and, in
' SetDocCustomProperty, means delete. Each public method that does any work indents the shared
' log, sets its module to "PROP", and releases the sets, set and property wrappers through
' ReleaseCOM before unindenting.
Option Explicit On

Module SEPropertyFunctions
#Region " Summary/DocumentSummaryinformation "
    ''' <summary>
    ''' Set names passed to PropertySets.Item. Each _D/_E pair is the German and English name of one
    ''' built-in property, translated both ways by GetForeinPropertyname and GetGermanPropertyname;
    ''' pairs with identical spellings ("Manager") translate to themselves.
    ''' </summary>
    Public Const SUMMARY_COLLECTION = "SummaryInformation"
    Public Const SUMMARY_TITEL_D = "Titel"
    Public Const SUMMARY_TITEL_E = "Title"
    Public Const SUMMARY_THEMA_D = "Thema"
    Public Const SUMMARY_THEMA_E = "Subject"
    Public Const SUMMARY_AUTOR_D = "Autor"
    Public Const SUMMARY_AUTOR_E = "Author"
    Public Const SUMMARY_KEYWORDS_D = "Stichwörter"
    Public Const SUMMARY_KEYWORDS_E = "Keywords"
    Public Const SUMMARY_COMMENTS_D = "Kommentare"
    Public Const SUMMARY_COMMENTS_E = "Comments"

    Public Const DOC_SUMMARY_COLLECTION = "DocumentSummaryInformation"
    Public Const DOC_SUMMARY_KATEGORIE_D = "Kategorie"
    Public Const DOC_SUMMARY_KATEGORIE_E = "Category"
    Public Const DOC_SUMMARY_MANAGER_D = "Manager"
    Public Const DOC_SUMMARY_MANAGER_E = "Manager"
    Public Const DOC_SUMMARY_FIRMA_D = "Firma"
    Public Const DOC_SUMMARY_FIRMA_E = "Company"


    ''' <summary>
    ''' Members take consecutive values from 0, so inserting one renumbers all later members;
    ''' GetDocPropertyByID needs one Case per member, or the member falls to Case Else and throws.
    ''' </summary>
    Friend Enum epbuFileProperties
        sePropsCategory = 0
        sePropsManager
        sePropsCompany
        sePropsSavingApplication
        sePropsStatus
        sePropsUsername
        sePropsCreationLocale
        sePropsDocumentID
        sePropsHardware
        sePropsMaterial
        sePropsDocumentNumber
        sePropsRevision
        sePropsProjectName
        sePropsTitle
        sePropsSubject
        sePropsAuthor
        sePropsKeywords
        sePropsComments
        sePropsTemplate
        sePropsLastAuthor
        sePropsCreationDate
        sePropsLastSaveDate
        sePropsApplicationName
    End Enum
    ''' <summary>
    ''' Further set names and German/English pairs for the name lookup; CUSTOM_COLLECTION is the
    ''' only set in which the name translation is skipped.
    ''' </summary>
    Public Const PROJECT_COLLECTION = "ProjectInformation"
    Public Const PROJECT_DOKUMENTNUMMER_D = "Dokumentnummer"
    Public Const PROJECT_DOKUMENTNUMMER_E = "Document Number"
    Public Const PROJECT_REVISION_D = "Revision"
    Public Const PROJECT_REVISION_E = "Revision"
    Public Const PROJECT_PROJECT_D = "Projektname"
    Public Const PROJECT_PROJECT_E = "Project Name"
    Public Const MECHANICAL_COLLECTION = "MechanicalModeling"
    Public Const MECHANICAL_MATERIAL_D = "Material"
    Public Const MECHANICAL_MATERIAL_E = "Material"
    Public Const CUSTOM_COLLECTION = "Custom"

    ''' <summary>
    ''' Codes compared with CInt(SEProperty.Type) in SetDocCustomProperty to decide whether an
    ''' existing custom property already has the type of the new value.
    ''' </summary>
    Public Const SE_Proptype_Long As Integer = 3
    Public Const SE_Proptype_Double As Integer = 5
    Public Const SE_Proptype_Boolean As Integer = 11
    Public Const SE_Proptype_String As Integer = 30
    Public Const SE_Proptype_Date As Integer = 64

    ''' <summary>
    ''' Compared with Type.Name, which is the short runtime name, so an Integer value yields "Int32"
    ''' and a Date yields "DateTime".
    ''' </summary>
    Public Const TYPE_NAME_Long = "Int64"
    Public Const TYPE_NAME_Short = "Int16"
    Public Const TYPE_NAME_Integer = "Int32"
    Public Const TYPE_NAME_Double = "Double"
    Public Const TYPE_NAME_Single = "Single"
    Public Const TYPE_NAME_Boolean = "Boolean"
    Public Const TYPE_NAME_String = "String"
    Public Const TYPE_NAME_Date = "DateTime"

    ''' <summary>
    ''' Returns the property's value as a String, or "" on any failure, so a missing property and an
    ''' empty value look the same to the caller; no exception leaves this function.
    ''' </summary>
    Public Function GetDocPropertyByName(ByRef SEDocument As Object, ByVal PropCollection As String, ByVal PropName As String) As String
        Dim SEProperties As SolidEdgeFramework_PBU.Properties = Nothing
        Dim SEPropertySets As SolidEdgeFramework_PBU.PropertySets = Nothing
        Dim SEProperty As SolidEdgeFramework_PBU.Property = Nothing
        Dim sPropertyName As String = ""

        ToolBase.g_logging.IndentLog()
        ' The module name is set on the shared logger and not restored on exit, so it stays "PROP"
        ' after the call.
        ToolBase.g_logging.LoggingModule = "PROP"
        GetDocPropertyByName = ""
        Try
            ' Properties is read late-bound from the Object parameter; if it is not a PropertySets
            ' the cast throws, the outer Catch takes it and "" is returned.
            SEPropertySets = DirectCast(SEDocument.Properties, SolidEdgeFramework_PBU.PropertySets)
            SEProperties = SEPropertySets.Item(PropCollection)
            ' The inner Try keeps a throwing lookup from aborting, so SEProperty stays Nothing and
            ' the translated-name retry below still runs.
            Try
                SEProperty = SEProperties.Item(PropName)
            Catch ex As Exception
            End Try

            ' Custom names are user-defined and have no translation, so the retry is only for
            ' built-in sets. Example: "Titel" in "SummaryInformation" is not found, so "Title" is
            ' tried.
            If ((SEProperty Is Nothing) And (PropCollection <> CUSTOM_COLLECTION)) Then
                ' ******* workaround to get foreign propety by German name ****************
                Err.Clear()
                sPropertyName = GetForeinPropertyname(PropName)
                ' An empty result means the name is in neither language table, so no second lookup
                ' is made; if that second lookup throws, the outer Catch returns "".
                If sPropertyName <> "" Then
                    SEProperty = SEProperties.Item(sPropertyName)
                End If
            End If

            If SEProperty Is Nothing Then
                ToolBase.g_logging.WriteLog("PROP", 4, "Propery get failed: " & PropName)
            Else
                ' CType converts numbers and dates by Visual Basic conversion rules, so non-string
                ' properties still come back as text.
                GetDocPropertyByName = CType(SEProperty.Value, String)
                ToolBase.g_logging.WriteLog("PROP", 4, "Propery get: " & PropName & "(" & GetDocPropertyByName.ToString & ")")
            End If
        Catch ex As Exception
        End Try
        ' Release runs on every path after the Try; ReleaseCOM skips Nothing, so objects never
        ' obtained before a failure cause no error.
        ReleaseCOM(SEProperty)
        ReleaseCOM(SEProperties)
        ReleaseCOM(SEPropertySets)
        ToolBase.g_logging.UnindentLog()
    End Function

    ''' <summary>
    ''' Unlike GetDocPropertyByName, a failure is logged and rethrown to the caller. On success
    ''' Propname receives the name the document reports for the property.
    ''' </summary>
    Public Function GetDocPropertyByID(ByRef SEDocument As Object, ByVal PropID As epbuFileProperties, ByRef Propname As String) As String
        Dim SEProperty As SolidEdgeFramework_PBU.Property = Nothing
        Dim SEProperties As SolidEdgeFramework_PBU.Properties = Nothing
        Dim SEPropertySets As SolidEdgeFramework_PBU.PropertySets = Nothing
        Dim sPropertyValue As String = ""

        ToolBase.g_logging.IndentLog()
        ToolBase.g_logging.LoggingModule = "PROP"
        GetDocPropertyByID = ""
        ' Cleared first so a caller that catches the exception still sees "" in Propname.
        Propname = ""
        Try
            Try
                SEPropertySets = DirectCast(SEDocument.Properties, SolidEdgeFramework_PBU.PropertySets)
                ' Each member maps to a fixed set index and property ID; these numbers are the
                ' only link between the enum and the document, so a new member needs its own Case
                ' here.
                Select Case PropID
                    Case epbuFileProperties.sePropsCategory
                        SEProperties = SEPropertySets.Item(3)
                        SEProperty = SEProperties.PropertyByID(2)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsManager
                        SEProperties = SEPropertySets.Item(3)
                        ' Manager and Company go through the collection's default member with an
                        ' index, where the other members use PropertyByID.
                        SEProperty = DirectCast(SEProperties(9), SolidEdgeFramework_PBU.Property)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsCompany
                        SEProperties = SEPropertySets.Item(3)
                        SEProperty = DirectCast(SEProperties(10), SolidEdgeFramework_PBU.Property)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsSavingApplication
                        SEProperties = SEPropertySets.Item(2)
                        SEProperty = SEProperties.PropertyByID(2)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsStatus
                        SEProperties = SEPropertySets.Item(2)
                        SEProperty = SEProperties.PropertyByID(7)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsUsername
                        SEProperties = SEPropertySets.Item(2)
                        SEProperty = SEProperties.PropertyByID(8)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsCreationLocale
                        SEProperties = SEPropertySets.Item(2)
                        SEProperty = SEProperties.PropertyByID(9)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsDocumentID
                        SEProperties = SEPropertySets.Item(2)
                        SEProperty = SEProperties.PropertyByID(6)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsHardware
                        SEProperties = SEPropertySets.Item(2)
                        SEProperty = SEProperties.PropertyByID(14)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsMaterial
                        SEProperties = SEPropertySets.Item(7)
                        SEProperty = SEProperties.PropertyByID(3)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsDocumentNumber
                        SEProperties = SEPropertySets.Item(5)
                        SEProperty = SEProperties.PropertyByID(2)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsRevision
                        SEProperties = SEPropertySets.Item(5)
                        SEProperty = SEProperties.PropertyByID(3)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsProjectName
                        SEProperties = SEPropertySets.Item(5)
                        SEProperty = SEProperties.PropertyByID(4)
                        sPropertyValue = CType(SEProperty.Value, String)

                    Case epbuFileProperties.sePropsTitle
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(2)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsSubject
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(3)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsAuthor
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(4)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsKeywords
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(5)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsComments
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(6)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsTemplate
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(7)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsLastAuthor
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(8)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsCreationDate
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(12)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsLastSaveDate
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(13)
                        sPropertyValue = CType(SEProperty.Value, String)
                    Case epbuFileProperties.sePropsApplicationName
                        SEProperties = SEPropertySets.Item(1)
                        SEProperty = SEProperties.PropertyByID(18)
                        sPropertyValue = CType(SEProperty.Value, String)

                    ' Reached by any value that is not one of the listed members, such as
                    ' CType(99, epbuFileProperties); the exception goes to the inner Catch, which
                    ' logs and rethrows it.
                    Case Else
                        ReleaseCOM(SEPropertySets)
                        Throw New ArgumentException("Wrong ID: " & PropID.ToString)
                End Select

                GetDocPropertyByID = sPropertyValue
                ' Read after the value, so if the property lookup failed the exception has already
                ' left this block and Propname stays "".
                Propname = SEProperty.Name

                ToolBase.g_logging.WriteLog("PROP", 4, "Propery get: " & PropID.ToString & "=" & Propname & "(" & sPropertyValue & ")")
            Catch ex As Exception
                ToolBase.g_logging.WriteLog("PROP", 4, "Propery get failed (" & PropID.ToString & "): " & ex.Message)
                ' Rethrown after logging; the Finally below still releases the objects and
                ' unindents the log before the caller sees the exception.
                Throw ex
            End Try
        Finally
            ' Runs on success and failure alike, which keeps IndentLog and UnindentLog balanced
            ' even when the exception propagates.
            ReleaseCOM(SEProperty)
            ReleaseCOM(SEProperties)
            ReleaseCOM(SEPropertySets)
            ToolBase.g_logging.UnindentLog()
        End Try
    End Function

#End Region

#Region "Custom Properties"
    ''' <summary>
    ''' Returns the custom property's value as text, or "" when the name is blank, the property is
    ''' missing or any call fails.
    ''' </summary>
    Public Function GetDocCustomProperty(ByRef SEDocument As Object, ByRef PropName As String) As String
        Dim SEProperty As SolidEdgeFramework_PBU.Property = Nothing
        Dim SEProperties As SolidEdgeFramework_PBU.Properties = Nothing
        Dim SEPropertySets As SolidEdgeFramework_PBU.PropertySets = Nothing

        GetDocCustomProperty = ""
        ' Leaves before IndentLog, so this path needs no UnindentLog; a blank or whitespace-only
        ' name never touches the document.
        If Trim(PropName) = "" Then Exit Function

        ToolBase.g_logging.IndentLog()
        ToolBase.g_logging.LoggingModule = "PROP"
        Try
            SEPropertySets = DirectCast(SEDocument.Properties, SolidEdgeFramework_PBU.PropertySets)
            SEProperties = SEPropertySets.Item(CUSTOM_COLLECTION)
            ' A leading "!" is the delete marker used by SetDocCustomProperty; stripping it lets
            ' the same name string read the property, so "!Weight" reads "Weight".
            If PropName.StartsWith("!") Then
                SEProperty = SEProperties.Item(PropName.Substring(1))
            Else
                SEProperty = SEProperties.Item(PropName)
            End If
            If SEProperty Is Nothing Then
                Exit Try
            End If
            ' Value.ToString formats by the value's own runtime type, where GetDocPropertyByName
            ' uses CType.
            GetDocCustomProperty = SEProperty.Value.ToString
            ToolBase.g_logging.WriteLog("PROP", 4, "Custom Propery get: " & PropName & " = " & GetDocCustomProperty)
        Catch ex As Exception
        End Try
        ReleaseCOM(SEProperty)
        ReleaseCOM(SEProperties)
        ReleaseCOM(SEPropertySets)
        ToolBase.g_logging.UnindentLog()
    End Function

    ''' <summary>
    ''' True only when the Custom set returns a property object without throwing. The "!" prefix is
    ''' not stripped here, so "!Weight" is looked up under that exact name.
    ''' </summary>
    Public Function TestDocCustomPropertyExists(ByRef SEDocument As Object, ByRef PropName As String) As Boolean
        Dim SEProperty As SolidEdgeFramework_PBU.Property = Nothing
        Dim SEProperties As SolidEdgeFramework_PBU.Properties = Nothing
        Dim SEPropertySets As SolidEdgeFramework_PBU.PropertySets = Nothing

        TestDocCustomPropertyExists = False
        If Trim(PropName) = "" Then Exit Function

        ToolBase.g_logging.IndentLog()
        ToolBase.g_logging.LoggingModule = "PROP"
        Try
            SEPropertySets = DirectCast(SEDocument.Properties, SolidEdgeFramework_PBU.PropertySets)
            SEProperties = SEPropertySets.Item(CUSTOM_COLLECTION)
            SEProperty = SEProperties.Item(PropName)
            If SEProperty Is Nothing Then
                Exit Try
            End If
            ToolBase.g_logging.WriteLog("PROP", 4, "Custom Propery exists: " & PropName)
            TestDocCustomPropertyExists = True
        Catch ex As Exception
        End Try
        ReleaseCOM(SEProperty)
        ReleaseCOM(SEProperties)
        ReleaseCOM(SEPropertySets)
        ToolBase.g_logging.UnindentLog()
    End Function

    ''' <summary>
    ''' Removes the named custom property from the Custom set. A blank name, a missing property or a
    ''' failed call leaves the document unchanged and raises nothing.
    ''' </summary>
    Public Sub DeleteDocCustomProperty(ByRef SEDocument As Object, ByRef PropName As String)
        Dim SEProperty As SolidEdgeFramework_PBU.Property = Nothing
        Dim SEProperties As SolidEdgeFramework_PBU.Properties = Nothing
        Dim SEPropertySets As SolidEdgeFramework_PBU.PropertySets = Nothing

        If Trim(PropName) = "" Then Exit Sub

        ToolBase.g_logging.IndentLog()
        ToolBase.g_logging.LoggingModule = "PROP"

        Try
            SEPropertySets = DirectCast(SEDocument.Properties, SolidEdgeFramework_PBU.PropertySets)
            SEProperties = SEPropertySets.Item(CUSTOM_COLLECTION)
            ' Same "!" stripping as GetDocCustomProperty, so a name carrying the delete marker
            ' from SetDocCustomProperty removes the same property.
            If PropName.StartsWith("!") Then
                SEProperty = SEProperties.Item(PropName.Substring(1))
            Else
                SEProperty = SEProperties.Item(PropName)
            End If
            If SEProperty Is Nothing Then
                Err.Clear()
                Exit Try
            End If
            ToolBase.g_logging.WriteLog("PROP", 4, "Custom Propery delete: " & PropName)
            SEProperty.Delete()
        Catch ex As Exception
        End Try
        ReleaseCOM(SEProperty)
        ReleaseCOM(SEProperties)
        ReleaseCOM(SEPropertySets)
        ToolBase.g_logging.UnindentLog()
    End Sub

    ''' <summary>
    ''' Returns True only when the chosen path finishes inside the Try. A blank name, a missing
    ''' property to delete (the Exit Try skips the True assignment) or any exception gives False.
    ''' </summary>
    Public Function SetDocCustomProperty(ByRef SEDocument As Object, ByRef PropName As String, ByRef PropValue As Object) As Boolean
        Dim SEPropertySets As SolidEdgeFramework_PBU.PropertySets = Nothing
        Dim SEProperties As SolidEdgeFramework_PBU.Properties = Nothing
        Dim SEProperty As SolidEdgeFramework_PBU.Property = Nothing

        Dim bPropertiesSaved As Boolean = False
        Dim bReturns As Boolean = False

        ' The function value is never assigned on this path, so it returns the Boolean default
        ' False and the log indentation is untouched.
        If Trim(PropName) = "" Then Exit Function

        ToolBase.g_logging.IndentLog()
        ToolBase.g_logging.LoggingModule = "PROP"
        Try
            SEPropertySets = DirectCast(SEDocument.Properties, SolidEdgeFramework_PBU.PropertySets)
            ' "!Weight" deletes "Weight". No Save of the set follows the delete on this path,
            ' unlike the create and update paths below.
            If PropName.StartsWith("!") Then
                'Delete custom Property
                SEProperties = SEPropertySets.Item(CUSTOM_COLLECTION)
                Try
                    SEProperty = SEProperties.Item(PropName.Substring(1))
                Catch ex As Exception
                End Try
                If SEProperty Is Nothing Then
                    Exit Try
                End If
                ToolBase.g_logging.WriteLog("PROP", 4, "Propery delete: " & PropName)
                SEProperty.Delete()
            Else
                SEProperties = SEPropertySets.Item(CUSTOM_COLLECTION)
                Try
                    SEProperty = SEProperties.Item(PropName)
                Catch ex As Exception
                End Try

                ' A new property is created only when it is missing and the value's text is
                ' non-empty. A missing property with an empty value falls to the Else branch with
                ' SEProperty still Nothing; reading its Type there throws, so the result is False
                ' and nothing is created.
                If ((SEProperty Is Nothing) And (PropValue.ToString <> "")) Then
                    'create new custom Property
                    ToolBase.g_logging.WriteLog("PROP", 4, "Propery create: " & PropName & "(" & PropValue.ToString & ")")
                    ' The set is saved right after Add, so the change is written before the
                    ' function returns.
                    SEProperty = SEProperties.Add(PropName, PropValue)
                    SEProperties.Save()
                    bPropertiesSaved = True
                Else
                    'Property already exists
                    Dim bDeleteProp As Boolean = False
                    ' Values whose type matches none of the branches below, such as Int64 or
                    ' Decimal, leave bDeleteProp False and go straight to the value comparison.
                    Dim MyType As Type = PropValue.GetType

                    'Test Property Type (SE Property Types: Date,Double,Integer,Boolean,String)
                    If (MyType.Name = TYPE_NAME_String) Then
                        If CInt(SEProperty.Type) <> SE_Proptype_String Then 'String
                            bDeleteProp = True
                        End If
                    ElseIf ((MyType.Name = TYPE_NAME_Double) Or (MyType.Name = TYPE_NAME_Single)) Then
                        If CInt(SEProperty.Type) <> SE_Proptype_Double Then 'Double
                            bDeleteProp = True
                        End If
                    ElseIf ((MyType.Name = TYPE_NAME_Short) Or (MyType.Name = TYPE_NAME_Integer)) Then
                        If CInt(SEProperty.Type) <> SE_Proptype_Long Then 'Integer
                            bDeleteProp = True
                        End If
                    ElseIf (MyType.Name = TYPE_NAME_Date) Then
                        If CInt(SEProperty.Type) <> SE_Proptype_Date Then ' Date
                            bDeleteProp = True
                        End If
                    ElseIf (MyType.Name = TYPE_NAME_Boolean) Then
                        If CInt(SEProperty.Type) <> SE_Proptype_Boolean Then
                            bDeleteProp = True
                        End If
                    End If

                    ' On a type mismatch the property is removed, added again under the
                    ' same name and saved, so the stored type follows the new value.
                    If bDeleteProp Then
                        SEProperty.Delete()
                        SEProperty = SEProperties.Add(PropName, PropValue)
                        bPropertiesSaved = True
                        SEProperties.Save()
                    Else
                        ' Values are compared as text, so an equal value causes no write or save.
                        ' Example: stored Double 2.5 and new Double 2.5 both give "2.5", so
                        ' nothing changes and the result is still True.
                        If SEProperty.Value.ToString <> PropValue.ToString Then
                            'set custom Property value
                            SEProperty = SEProperties.Add(PropName, PropValue)
                            bPropertiesSaved = True
                            SEProperties.Save()
                            ToolBase.g_logging.WriteLog("PROP", 4, "Propery set: " & PropName & "(" & PropValue.ToString & ")")
                        End If
                    End If
                End If
            End If
            ' Reached on every path that leaves the branches above normally, including when no
            ' change was needed.
            bReturns = True
        Catch ex As Exception
        End Try

        ' Released in reverse order of acquisition; the locals are cleared afterwards so no
        ' released wrapper can be used below.
        ReleaseCOM(SEProperty)
        SEProperty = Nothing
        ReleaseCOM(SEProperties)
        SEProperties = Nothing
        ReleaseCOM(SEPropertySets)
        SEPropertySets = Nothing
        ToolBase.g_logging.UnindentLog()

        SetDocCustomProperty = bReturns
    End Function


#End Region

#Region "Private Methodes"

    ' ******* workaround to get foreign propety by German name ****************
    Private Function GetForeinPropertyname(ByVal sPropertyName As String) As String
        ' Maps a German name to its English one and, when there is no German match, an English
        ' name to its German one, so one call serves both directions. Example: "Autor" gives
        ' "Author"; "Author" has no German case here and gives "Autor" through
        ' GetGermanPropertyname. Unknown names give "".
        GetForeinPropertyname = ""
        Select Case sPropertyName
            Case SUMMARY_TITEL_D
                GetForeinPropertyname = SUMMARY_TITEL_E

            Case SUMMARY_THEMA_D
                GetForeinPropertyname = SUMMARY_THEMA_E

            Case SUMMARY_AUTOR_D
                GetForeinPropertyname = SUMMARY_AUTOR_E

            Case SUMMARY_KEYWORDS_D
                GetForeinPropertyname = SUMMARY_KEYWORDS_E

            Case SUMMARY_COMMENTS_D
                GetForeinPropertyname = SUMMARY_COMMENTS_E

            Case DOC_SUMMARY_KATEGORIE_D
                GetForeinPropertyname = DOC_SUMMARY_KATEGORIE_E

            Case DOC_SUMMARY_MANAGER_D
                GetForeinPropertyname = DOC_SUMMARY_MANAGER_E

            Case DOC_SUMMARY_FIRMA_D
                GetForeinPropertyname = DOC_SUMMARY_FIRMA_E

            Case PROJECT_DOKUMENTNUMMER_D
                GetForeinPropertyname = PROJECT_DOKUMENTNUMMER_E

            Case PROJECT_REVISION_D
                GetForeinPropertyname = PROJECT_REVISION_E

            Case PROJECT_PROJECT_D
                GetForeinPropertyname = PROJECT_PROJECT_E

            Case MECHANICAL_MATERIAL_D
                GetForeinPropertyname = MECHANICAL_MATERIAL_E

        End Select
        ' An empty result means the input was not a German name, so the reverse table is tried; a
        ' name that is in neither table still ends as "".
        If GetForeinPropertyname = "" Then
            GetForeinPropertyname = GetGermanPropertyname(sPropertyName)
        End If
    End Function

    ''' <summary>
    ''' Reverse of the German-to-English table above; each pair must be present in both tables, or
    ''' translation works in one direction only.
    ''' </summary>
    Private Function GetGermanPropertyname(ByVal sPropertyName As String) As String
        GetGermanPropertyname = ""

        Select Case sPropertyName
            Case SUMMARY_TITEL_E
                GetGermanPropertyname = SUMMARY_TITEL_D

            Case SUMMARY_THEMA_E
                GetGermanPropertyname = SUMMARY_THEMA_D

            Case SUMMARY_AUTOR_E
                GetGermanPropertyname = SUMMARY_AUTOR_D

            Case SUMMARY_KEYWORDS_E
                GetGermanPropertyname = SUMMARY_KEYWORDS_D

            Case SUMMARY_COMMENTS_E
                GetGermanPropertyname = SUMMARY_COMMENTS_D

            Case DOC_SUMMARY_KATEGORIE_E
                GetGermanPropertyname = DOC_SUMMARY_KATEGORIE_D

            Case DOC_SUMMARY_MANAGER_E
                GetGermanPropertyname = DOC_SUMMARY_MANAGER_D

            Case DOC_SUMMARY_FIRMA_E
                GetGermanPropertyname = DOC_SUMMARY_FIRMA_D

            Case PROJECT_DOKUMENTNUMMER_E
                GetGermanPropertyname = PROJECT_DOKUMENTNUMMER_D

            Case PROJECT_REVISION_E
                GetGermanPropertyname = PROJECT_REVISION_D

            Case PROJECT_PROJECT_E
                GetGermanPropertyname = PROJECT_PROJECT_D

            Case MECHANICAL_MATERIAL_E
                GetGermanPropertyname = MECHANICAL_MATERIAL_D

        End Select

    End Function



    ''' <summary>
    ''' ReleaseComObject decrements the runtime wrapper's reference count, so the object must
    ''' not be used by the caller afterwards. Nothing and an object that is no COM object are
    ''' skipped.
    ''' </summary>
    Friend Sub ReleaseCOM(ByVal this As Object)
        ' AndAlso keeps IsComObject from being called with Nothing; the count that
        ' ReleaseComObject returns is not used.
        If (Not this Is Nothing) AndAlso Runtime.InteropServices.Marshal.IsComObject(this) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(this)
        End If
    End Sub
#End Region

End Module
