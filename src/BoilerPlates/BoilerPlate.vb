' Defines a boilerplate entry with an id plus plain and RTF text, a list wrapper for XML
' serialization, and a comparer that orders entries by id or by text in either direction. The
' comparer's sort field and direction are fixed when it is constructed.
Imports System.Xml.Serialization

Namespace BoilerPlates

    Public Class BoilerPlate

        Private pBoilerPlateId As Integer
        Private pBoilerPlateText As String
        Private pBoilerPlateRtf As String

        Public Sub New()

        End Sub

        Public Property Id() As Integer
            Get
                Return pBoilerPlateId
            End Get
            Set(ByVal value As Integer)
                pBoilerPlateId = value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return pBoilerPlateText
            End Get
            Set(ByVal value As String)
                pBoilerPlateText = value
            End Set
        End Property

        Public Property Rtf() As String
            Get
                Return pBoilerPlateRtf
            End Get
            Set(ByVal value As String)
                pBoilerPlateRtf = value
            End Set
        End Property

    End Class

    Public Class BoilerPlateComparer
        Implements IComparer(Of BoilerPlate)

        Private pSortOrder As SortOrder

        Private pPropertyToSort As BoilerPlateComparer.PropToSort

        Public Sub New(ByVal propertyToSort As BoilerPlateComparer.PropToSort)
            Me.New(propertyToSort, SortOrder.Ascending)
        End Sub

        Public Sub New(ByVal propertyToSort As BoilerPlateComparer.PropToSort, ByVal sortOrder As SortOrder)
            pPropertyToSort = propertyToSort
            pSortOrder = sortOrder
        End Sub

        ''' <summary>
        ''' Returns 0 for order None and for equal keys. Otherwise the sign follows the key
        ''' comparison and is flipped for descending; ids 3 and 7 give -1 ascending and 1
        ''' descending.
        ''' </summary>
        Public Function Compare(ByVal x As BoilerPlate, ByVal y As BoilerPlate) _
        As Integer Implements IComparer(Of BoilerPlate).Compare

            Dim retVal As Integer = 0

            If pSortOrder = SortOrder.None Then
                Return 0
            End If

            If pPropertyToSort = BoilerPlateComparer.PropToSort.Id Then
                If x.Id > y.Id Then
                    If pSortOrder = SortOrder.Ascending Then
                        retVal = 1
                    Else
                        retVal = -1
                    End If
                ElseIf x.Id < y.Id Then
                    If pSortOrder = SortOrder.Ascending Then
                        retVal = -1
                    Else
                        retVal = 1
                    End If
                End If
            End If

            If pPropertyToSort = BoilerPlateComparer.PropToSort.Text Then
                ' Uses Visual Basic's string relational operators, so case handling depends on the
                ' project's Option Compare setting, and a Nothing text compares as an empty
                ' string.
                If x.Text > y.Text Then
                    If pSortOrder = SortOrder.Ascending Then
                        retVal = 1
                    Else
                        retVal = -1
                    End If
                ElseIf x.Text < y.Text Then
                    If pSortOrder = SortOrder.Ascending Then
                        retVal = -1
                    Else
                        retVal = 1
                    End If
                End If
            End If

            Return retVal

        End Function

        Public Enum PropToSort
            Id = 0
            Text = 1
        End Enum

    End Class

    Public Class BoilerPlates

        ''' <summary>
        ''' Starts as an empty list, so a new instance returns an empty list rather than Nothing
        ''' until the setter replaces it.
        ''' </summary>
        Private pBoilerPlates As New List(Of BoilerPlate)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' XmlElement names each item BoilerPlate and writes the items directly under the
        ''' BoilerPlates element, with no wrapping list element.
        ''' </summary>
        <XmlElement(ElementName:="BoilerPlate")> _
        Public Property BoilerPlatesList() As List(Of BoilerPlate)
            Get
                Return pBoilerPlates
            End Get
            Set(ByVal value As List(Of BoilerPlate))
                pBoilerPlates = value
            End Set
        End Property

    End Class

End Namespace
