Option Strict On
Option Explicit On

Namespace Reporting

    ''' <summary>
    ''' In a row, many entries exists. Each entry is an interaktion of the user wich the program
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PowerPointReportRowEntry

        ''' <summary>
        ''' Declares, which type of answer the user gives
        ''' </summary>
        ''' <remarks></remarks>
        Private PPRREIsUserField As Boolean = False

        ''' <summary>
        ''' Dedares, which type of Field the answer belongs to
        ''' </summary>
        ''' <remarks></remarks>
        Private PPRREFieldType As String = ""

        ''' <summary>
        ''' Shows the value of the answer
        ''' </summary>
        ''' <remarks></remarks>
        Private PPRREValue As String = ""

        Public Property IsUserField() As Boolean
            Get
                Return PPRREIsUserField
            End Get
            Set(ByVal value As Boolean)
                PPRREIsUserField = value
            End Set
        End Property

        ''' <summary>
        ''' FieldType and Value start as empty strings and IsUserField as False, so a new entry is a
        ''' non-user entry with no text.
        ''' </summary>
        Public Property FieldType() As String
            Get
                Return PPRREFieldType
            End Get
            Set(ByVal value As String)
                PPRREFieldType = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the answer as text whatever the field type.
        ''' </summary>
        Public Property Value() As String
            Get
                Return PPRREValue
            End Get
            Set(ByVal value As String)
                PPRREValue = value
            End Set
        End Property
    End Class

End Namespace
