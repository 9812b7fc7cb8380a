Option Strict On
Option Explicit On


Namespace Reporting
	''' <summary> Provides parameter constants that can be used in reports</summary>
	''' <remarks>
	'''	<para>These parameters will be used by the User Report class and SEP class for reporting changes</para> 
	'''	<para>at the moment all parameter will be stored as lower case values. This should be considered by adding new parameters</para>
	'''	<para>for instance</para>
	'''	<para>This example shows a how a parameter can be used in an identifier</para>
	'''	<code>
	'''	&lt;% process.timing.target_date,show="answered",group="followup" %>
	''' </code>
	'''	<para>This value besides the value of the identifier, designates that the </para>
	''' </remarks>
	Public NotInheritable Class ReportIdentifierParameters
        ''' <summary>
        ''' Names are compared with ParamList keys, which setParameterList lower-cases, so every
        ''' name here must stay lower case.
        ''' </summary>
        Public Const TEMPLATE_NAME As String = "template"

        Public Const INCLUSIVE_HEADING As String = "inclusiveheading"
        Public Const FORMAT_USER_VALUE As String = "format"
        Public Const INCLUDE_LEGEND_FOR_CHARTS As String = "includelegend"
        Public Const DISPLAY_LEVEL As String = "displaylevel"
        Public Const INCLUDE_NOTES As String = "displaynotes"

		''' <summary> provides informations about the value(s) that should be shown or not in the report	</summary>
		''' <remarks> The parameter can have the following values:
		''' <list type="bullet">
		''' <item>everything: every available information are listed</item>
		''' <item>answered: information which belongs to an answered question</item>
        ''' <item>selected: information which belongs to an answered option</item>
		''' </list>
		''' else an error will occurs
		''' </remarks>
		Private Shared RIPShowParam As String = "show"

        ''' <summary> provides informations about the listed processes	</summary>
        ''' <remarks>This parameter holds information about the processes which should be put out in the forms </remarks>
        Private Shared RIPProcessList As String = "processlist"


		''' <summary> provides informations about the groups of information which should be put out	</summary>
		''' <remarks>This parameter holds information about a further separation of the information. </remarks>
		Private Shared RIPGroup As String = "group"

		''' <summary>
		''' These keys only name size and position parameters; their values arrive as lower-cased
		''' strings.
		''' </summary>
		Private Shared RIPWidth As String = "width"
		Private Shared RIPHeight As String = "height"
		Private Shared RIPLeft As String = "left"
		Private Shared RIPTop As String = "top"

        ''' <summary>
        ''' The Shared fields are not ReadOnly, but only their declarations assign them, so these
        ''' properties return fixed names.
        ''' </summary>
        Public Shared ReadOnly Property Show() As String
            Get
                Return RIPShowParam
            End Get
        End Property

        Public Shared ReadOnly Property Group() As String
            Get
                Return RIPGroup
            End Get
        End Property

        Public Shared ReadOnly Property Width() As String
            Get
                Return RIPWidth
            End Get
        End Property

        Public Shared ReadOnly Property Height() As String
            Get
                Return RIPHeight
            End Get
        End Property

        Public Shared ReadOnly Property Left() As String
            Get
                Return RIPLeft
            End Get
        End Property

        Public Shared ReadOnly Property Top() As String
            Get
                Return RIPTop
            End Get
        End Property

        Public Shared ReadOnly Property ProcessList() As String
            Get
                Return RIPProcessList
            End Get
        End Property
    End Class

    ''' <summary> Provides parameter values that can be used in reports</summary>
    ''' <remarks>
    '''	<para>These parameters will be used by the User Report class and SEP class for reporting changes</para> 
    ''' </remarks>
    Public NotInheritable Class ReportIdentifierParameterValues
        ''' <summary>
        ''' Compared with ParamList values, which are lower-cased, so these must stay lower case.
        ''' The defined values are all, selected and answered.
        ''' </summary>
        Private Shared RIPVAll As String = "all"
        Private Shared RIPVSelected As String = "selected"
        Private Shared RIPVAnswered As String = "answered"

        Public Shared ReadOnly Property All() As String
            Get
                Return RIPVAll
            End Get
        End Property

        Public Shared ReadOnly Property Selected() As String
            Get
                Return RIPVSelected
            End Get
        End Property

        Public Shared ReadOnly Property Answered() As String
            Get
                Return RIPVAnswered
            End Get
        End Property
    End Class
End Namespace
