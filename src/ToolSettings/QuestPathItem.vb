' Describes one named path entry with a default flag; its fields start as empty strings and False
' rather than Nothing. Nothing here limits how many entries in a list are marked default, so any
' such rule is up to the code holding the list.
Namespace ToolSettings
Public Class QuestPathItem
    Private _Name as String = ""
    Private _Path as String = ""
    Private _IsDefault As Boolean = False


    Public Property Name() as String
        Get
            Return _Name 
        End Get
        Set(ByVal value as String)
            _Name = value 
        End Set
    End Property
    Public Property Path() as String
        Get
            Return _Path 
        End Get
        Set(ByVal value as String)
            _Path = value 
        End Set
    End Property

    Public Property IsDefault As Boolean
        Get
            Return _IsDefault
        End Get
        Set(ByVal value As Boolean)
            _IsDefault = value
        End Set
    End Property
End Class
End Namespace
