' Stand-in for the CAD host's assembly types: an assembly document, its occurrences and the
' sub-occurrences of a sub-assembly as placed in it. It only keeps each one's visibility.
Imports System.Collections.ObjectModel
Imports SolidEdgeFramework_PBU

Namespace SolidEdgeAssembly_PBU

    Public Class AssemblyDocument
        Inherits Document

        Public ReadOnly Property Occurrences As New Occurrences

        Public Sub New(ByVal FullName As String)
            MyBase.New(FullName, DocumentTypeConstants.igAssemblyDocument)
        End Sub
    End Class

    Public Class Occurrences
        Inherits Collection(Of Occurrence)
    End Class

    ''' <summary>
    ''' What an occurrence and a sub-occurrence share: the placed document, its visibility and,
    ''' for a sub-assembly, its sub-occurrences, made once so that a visibility once set stays.
    ''' </summary>
    Public MustInherit Class PlacedDocument
        Private m_SubOccurrences As SubOccurrences
        Protected ReadOnly Document As Object
        Public Property Visible As Boolean = True

        Protected Sub New(ByVal Document As Object)
            Me.Document = Document
        End Sub

        Public ReadOnly Property Subassembly As Boolean
            Get
                Return TypeOf Document Is AssemblyDocument
            End Get
        End Property

        Public ReadOnly Property SubOccurrences As SubOccurrences
            Get
                If m_SubOccurrences Is Nothing Then m_SubOccurrences = New SubOccurrences(Document)
                Return m_SubOccurrences
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A document placed in an assembly.
    ''' </summary>
    Public Class Occurrence
        Inherits PlacedDocument

        Public Sub New(ByVal Document As Object)
            MyBase.New(Document)
        End Sub

        Public ReadOnly Property OccurrenceDocument As Object
            Get
                Return Document
            End Get
        End Property

        Public ReadOnly Property OccurrenceFileName As String
            Get
                Return Document.FullName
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

    ''' <summary>
    ''' A document placed in a sub-assembly, as that sub-assembly is placed in the assembly.
    ''' </summary>
    Public Class SubOccurrence
        Inherits PlacedDocument

        Friend Sub New(ByVal Document As Object)
            MyBase.New(Document)
        End Sub

        Public ReadOnly Property SubOccurrenceFileName As String
            Get
                Return Document.FullName
            End Get
        End Property
    End Class

End Namespace
