' Stand-in for the CAD host's framework types: the application, its documents, commands and
' property sets, holding only what the add-in calls and what the host's part needs to build
' a document. It is not the host: nothing is drawn and nothing is written to a file.
Imports System.Collections.ObjectModel

Namespace SolidEdgeFramework_PBU

    Public Enum DocumentTypeConstants
        igPartDocument = 1
        igAssemblyDocument
        igDraftDocument
    End Enum

    Public Enum DocumentDownloadLevel
        DocumentOnly = 1
    End Enum

    Public Class Application
        Public Property ActiveDocument As Object
        Public Property SolidEdgeTCE As SolidEdgeTCE
        Public Property ScreenUpdating As Boolean = True
        Public ReadOnly Property Documents As Documents

        Public Sub New()
            Documents = New Documents(Me)
        End Sub

        Public Function CreateCommand() As Command
            Return New Command
        End Function
    End Class

    Public Class Documents
        Inherits Collection(Of Object)

        Private ReadOnly m_Application As Application

        Friend Sub New(ByVal Application As Application)
            m_Application = Application
        End Sub

        ''' <summary>
        ''' Opens a draft file, which must exist; the opened draft becomes the active document.
        ''' </summary>
        Public Function Open(ByVal Filename As String) As Object
            If Not System.IO.File.Exists(Filename) Then Throw New System.IO.FileNotFoundException("Not found", Filename)
            Dim Draft As New DraftDocument(Filename)
            Add(Draft)
            m_Application.ActiveDocument = Draft
            Return Draft
        End Function
    End Class

    Public Interface DISECommand
        Property Done As Boolean
    End Interface

    Public Class Command
        Implements DISECommand

        Public Property Done As Boolean Implements DISECommand.Done
    End Class

    ''' <summary>
    ''' What the host's documents share; each kind of document fixes its type.
    ''' </summary>
    Public MustInherit Class Document
        Public ReadOnly Property FullName As String
        Public ReadOnly Property Type As DocumentTypeConstants
        Public Property InPlaceActivated As Boolean
        Public ReadOnly Property Properties As New PropertySets

        Protected Sub New(ByVal FullName As String, ByVal Type As DocumentTypeConstants)
            Me.FullName = FullName
            Me.Type = Type
        End Sub
    End Class

    Public Class PartDocument
        Inherits Document

        Public Property HardwareFile As Boolean

        Public Sub New(ByVal FullName As String)
            MyBase.New(FullName, DocumentTypeConstants.igPartDocument)
        End Sub
    End Class

    Public Class DraftDocument
        Inherits Document

        Public Sub New(ByVal FullName As String)
            MyBase.New(FullName, DocumentTypeConstants.igDraftDocument)
        End Sub
    End Class

    Public Class PropertySets
        Private ReadOnly m_Sets As New List(Of Properties)

        ''' <summary>
        ''' Appends a property set, so the host's part builds a document's sets in their order.
        ''' </summary>
        Public Function Add(ByVal Name As String) As Properties
            Dim NewSet As New Properties(Name)
            m_Sets.Add(NewSet)
            Return NewSet
        End Function

        ''' <summary>
        ''' A set by name or by 1-based position; an unknown name throws.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Properties
            Get
                If TypeOf Index Is String Then Return m_Sets.First(Function(s) s.Name = Index)
                Return m_Sets(Index - 1)
            End Get
        End Property
    End Class

    Public Class Properties
        Friend ReadOnly Items As New List(Of [Property])
        Private m_NextID As Integer = 2
        Public ReadOnly Property Name As String

        ''' <summary>
        ''' False from a property's creation, change or deletion until Save.
        ''' </summary>
        Public Property Saved As Boolean = True

        Friend Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        ''' <summary>
        ''' A property by name or by 1-based position; an unknown name throws.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As [Property]
            Get
                If TypeOf Index Is String Then Return Items.First(Function(p) p.Name = Index)
                Return Items(Index - 1)
            End Get
        End Property

        Public Function PropertyByID(ByVal ID As Integer) As [Property]
            Return Items.First(Function(p) p.ID = ID)
        End Function

        ''' <summary>
        ''' Creates the property, its ID numbered from 2 in the order of creation, or sets the
        ''' value of the one that has this name.
        ''' </summary>
        Public Function Add(ByVal Name As String, ByVal Value As Object) As [Property]
            Dim Found As [Property] = Items.Find(Function(p) p.Name = Name)
            If Found Is Nothing Then
                Found = New [Property](Me, Name, m_NextID)
                m_NextID += 1
                Items.Add(Found)
            End If
            Found.Value = Value
            Saved = False
            Return Found
        End Function

        ''' <summary>
        ''' The stand-in keeps properties in memory only, so Save only marks them saved.
        ''' </summary>
        Public Sub Save()
            Saved = True
        End Sub
    End Class

    Public Class [Property]
        Private ReadOnly m_Parent As Properties
        Public ReadOnly Property Name As String
        Public ReadOnly Property ID As Integer
        Public Property Value As Object

        Friend Sub New(ByVal Parent As Properties, ByVal Name As String, ByVal ID As Integer)
            m_Parent = Parent
            Me.Name = Name
            Me.ID = ID
        End Sub

        ''' <summary>
        ''' The type follows the value: String 30, Double 5, Integer 3, Boolean 11, Date 64.
        ''' </summary>
        Public ReadOnly Property Type As Integer
            Get
                Select Case System.Type.GetTypeCode(Value.GetType)
                    Case TypeCode.String
                        Return 30
                    Case TypeCode.Double, TypeCode.Single
                        Return 5
                    Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64
                        Return 3
                    Case TypeCode.Boolean
                        Return 11
                    Case TypeCode.DateTime
                        Return 64
                    Case Else
                        Return 0
                End Select
            End Get
        End Property

        Public Sub Delete()
            m_Parent.Items.Remove(Me)
            m_Parent.Saved = False
        End Sub
    End Class

End Namespace
