Imports System.Windows.Forms
Imports Jaltazo.Parameter

Public Class TreeNodeDB
    Inherits TreeNode

    Enum Types
        None '通常、エラー
        Root
        ServerInstance
        Db
        Table
        View
        StoredProcedure
        UserFunction
        RootTable
        RootView
        RootStoredProcedure
        RootUserFunction
        Param
        Datatype
    End Enum

    Public Type As Types
    Public DatabaseName As String
    Public InstanceName As String
    ''' <summary>
    ''' The constructor always assigns this field, so when its argument is omitted the field ends up
    ''' Nothing rather than this new HDatabase.
    ''' </summary>
    Public paramDB As New HDatabase


    ''' <summary>
    ''' The image indexes default to 0, which is the first image of the TreeView's ImageList, and
    ''' type defaults to None.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal dbname As String _
    , Optional ByVal imgindex As Integer = 0 _
    , Optional ByVal selimgindex As Integer = 0 _
    , Optional ByVal type As Types = Types.None _
    , Optional ByVal InstanceName As String = "" _
    , Optional ByVal paramDB As HDatabase = Nothing)
        ' VB names are case-insensitive, so the parameters text, type and paramDB shadow the
        ' members, and Me. is needed to reach the members.
        Me.Text = text
        Me.Type = type
        Me.DatabaseName = dbname
        Me.ImageIndex = imgindex
        Me.SelectedImageIndex = selimgindex
        Me.InstanceName = InstanceName

        Me.paramDB = paramDB

    End Sub

End Class
