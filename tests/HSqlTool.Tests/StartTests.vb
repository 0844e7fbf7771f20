Imports Xunit

''' <summary>T1 and the build issue's check that every window of the programs and the library opens.</summary>
Public Class StartTests
    Implements IDisposable

    ''' <summary>
    ''' Closing every window left by a test keeps frmMain and the forms it opened out of the next
    ''' test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub Start_BuildsTreeFromEnabledInstanceAndTakesProductNameAsTitle()
        ' Only instance 0 is enabled, and the settings file frmMain reads when it starts is
        ' written before the form is created.
        Dim prm As New HSqlTool.SettingParam
        prm.Instance(0).Enable = True
        prm.Instance(0).InstanceName = "LOCALHOST"
        Jaltazo.HSerialize.Serialize(prm, HSqlTool.SettingParam.XML_FILENAME)

        Dim frm As New HSqlTool.frmMain
        frm.Show()
        Assert.True(PumpUntil(Function() frm.PanelTree.Visible AndAlso frm.tv.Nodes.Count > 0))
        Assert.Equal("SQL Server", frm.tv.Nodes(0).Text)
        Assert.Equal("LOCALHOST", frm.tv.Nodes(0).Nodes(0).Text)
        ' The title is expected to equal the product name of the running executable.
        Assert.Equal(FileVersionInfo.GetVersionInfo(Application.ExecutablePath).ProductName, frm.Text)
    End Sub

    <Fact>
    Public Sub EveryFormOfTheProgramsAndTheLibraryOpens()
        Dim failures As New List(Of String)
        ' Forms are collected from both programs and the shared library.
        Dim assemblies() As Reflection.Assembly = {GetType(HSqlTool.frmMain).Assembly, GetType(HSysInfo.frmMain).Assembly, GetType(Jaltazo.HString).Assembly}
        ' A dialog that a form opens while showing is cancelled, so the loop never blocks.
        Using answerer As New DialogAnswerer(DialogResult.Cancel)
            For Each asm As Reflection.Assembly In assemblies
                For Each t As Type In asm.GetTypes()
                    ' Activator needs a concrete type with a parameterless constructor.
                    If Not GetType(Form).IsAssignableFrom(t) OrElse t.IsAbstract OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
                    Try
                        Dim f As Form = CType(Activator.CreateInstance(t), Form)
                        ' Result windows are shown with a table in their DataSet.
                        Dim dsField As Reflection.FieldInfo = t.GetField("ds")
                        If dsField IsNot Nothing Then CType(dsField.GetValue(f), DataSet).Tables.Add("t")
                        ' The restore settings window is shown with the file list of a backup.
                        If TypeOf f Is HSqlTool.SetDbNameForm Then
                            CType(f, HSqlTool.SetDbNameForm).DbPath = "C:\Data\db.mdf"
                            CType(f, HSqlTool.SetDbNameForm).LogPath = "C:\Data\db_log.ldf"
                        End If
                        f.Show()
                        ' With a condition that never holds, this simply pumps messages for 300
                        ' ms, letting Load and painting run.
                        PumpUntil(Function() False, 300)
                        EndForm(f)
                        PumpUntil(Function() False, 100)
                    Catch ex As Exception
                        ' GetBaseException unwraps the error thrown inside the form. Failures are
                        ' collected, so one bad form does not stop the rest, and all of them
                        ' appear in the final assertion.
                        failures.Add(t.FullName & ": " & ex.GetBaseException().Message)
                    End Try
                Next
            Next
        End Using
        Assert.Empty(failures)
    End Sub
End Class
