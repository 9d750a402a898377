' Stand-in for the CAD host's assembly types: an assembly document, its occurrences and the
' sub-occurrences of a sub-assembly as placed in it. It only keeps each one's visibility.
Imports System.Collections.ObjectModel
Imports SolidEdgeFramework_PBU

Namespace SolidEdgeAssembly_PBU

    Public Class AssemblyDocument
        Public ReadOnly Property FullName As String
        Public ReadOnly Property Type As DocumentTypeConstants = DocumentTypeConstants.igAssemblyDocument
        Public Property InPlaceActivated As Boolean
        Public ReadOnly Property Properties As New PropertySets
        Public ReadOnly Property Occurrences As New Occurrences

        Public Sub New(ByVal FullName As String)
            Me.FullName = FullName
        End Sub
    End Class

    Public Class Occurrences
        Inherits Collection(Of Occurrence)
    End Class

    ''' <summary>
    ''' A document placed in an assembly. A sub-assembly's sub-occurrences are made once, so
    ''' that a visibility once set stays.
    ''' </summary>
    Public Class Occurrence
        Private m_SubOccurrences As SubOccurrences
        Public ReadOnly Property OccurrenceDocument As Object
        Public Property Visible As Boolean = True

        Public Sub New(ByVal Document As Object)
            OccurrenceDocument = Document
        End Sub

        Public ReadOnly Property OccurrenceFileName As String
            Get
                Return OccurrenceDocument.FullName
            End Get
        End Property

        Public ReadOnly Property Subassembly As Boolean
            Get
                Return TypeOf OccurrenceDocument Is AssemblyDocument
            End Get
        End Property

        Public ReadOnly Property SubOccurrences As SubOccurrences
            Get
                If m_SubOccurrences Is Nothing Then m_SubOccurrences = New SubOccurrences(OccurrenceDocument)
                Return m_SubOccurrences
            End Get
        End Property
    End Class

    Public Class SubOccurrences
        Inherits Collection(Of SubOccurrence)

        Friend Sub New(ByVal Document As Object)
            If TypeOf Document Is AssemblyDocument Then
                For Each Placed As Occurrence In DirectCast(Document, AssemblyDocument).Occurrences
                    Add(New SubOccurrence(Placed.OccurrenceDocument))
                Next
            End If
        End Sub
    End Class

    Public Class SubOccurrence
        Private ReadOnly m_Document As Object
        Private m_SubOccurrences As SubOccurrences
        Public Property Visible As Boolean = True

        Friend Sub New(ByVal Document As Object)
            m_Document = Document
        End Sub

        Public ReadOnly Property SubOccurrenceFileName As String
            Get
                Return m_Document.FullName
            End Get
        End Property

        Public ReadOnly Property Subassembly As Boolean
            Get
                Return TypeOf m_Document Is AssemblyDocument
            End Get
        End Property

        Public ReadOnly Property SubOccurrences As SubOccurrences
            Get
                If m_SubOccurrences Is Nothing Then m_SubOccurrences = New SubOccurrences(m_Document)
                Return m_SubOccurrences
            End Get
        End Property
    End Class

End Namespace
