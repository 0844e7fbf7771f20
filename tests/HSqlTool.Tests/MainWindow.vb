Imports System.Reflection

''' <summary>Opens HSqlTool's main window on given settings and drives its tree as a user would.</summary>
Public Module MainWindow

    ''' <summary>Writes SettingParam.xml with the given instances enabled, then shows frmMain until its tree is built.</summary>
    Public Function OpenMain(ByVal instances() As String, Optional ByVal loginMode As Integer = 1) As HSqlTool.frmMain
        Dim prm As New HSqlTool.SettingParam
        For i As Integer = 0 To instances.Length - 1
            prm.Instance(i).Enable = True
            prm.Instance(i).InstanceName = instances(i)
            prm.Instance(i).LoginMode = loginMode
            prm.Instance(i).Password = "pw"
        Next
        Jaltazo.HSerialize.Serialize(prm, HSqlTool.SettingParam.XML_FILENAME)
        Dim frm As New HSqlTool.frmMain
        frm.Show()
        Xunit.Assert.True(PumpUntil(Function() frm.PanelTree.Visible AndAlso frm.tv.Nodes.Count > 0),
            "tree not built; open forms: " & String.Join(" | ", Application.OpenForms.Cast(Of Form).Select(Function(f) TextOf(f))))
        Return frm
    End Function

    ''' <summary>Double-clicks a node: selects it and raises the tree's DoubleClick.</summary>
    Public Sub DoubleClick(ByVal frm As HSqlTool.frmMain, ByVal node As TreeNode)
        frm.tv.SelectedNode = node
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.tv, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>Chooses a context-menu entry on a node.</summary>
    Public Sub Choose(ByVal frm As HSqlTool.frmMain, ByVal node As TreeNode, ByVal item As MenuItem)
        frm.tv.SelectedNode = node
        item.PerformClick()
        Application.DoEvents()
    End Sub

    Public Function Child(ByVal node As TreeNode, ByVal text As String) As TreeNode
        Return node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = text)
    End Function

    Public Function Names(ByVal node As TreeNode) As String()
        Return node.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>The instance node, with its databases listed and the database db opened.</summary>
    Public Function OpenDatabase(ByVal frm As HSqlTool.frmMain, ByVal db As String) As TreeNode
        Dim instance As TreeNode = frm.tv.Nodes(0).Nodes(0)
        DoubleClick(frm, instance)
        Dim dbNode As TreeNode = Child(instance, db)
        DoubleClick(frm, dbNode)
        Return dbNode
    End Function
End Module
