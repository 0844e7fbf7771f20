Imports System.Data.SqlClient
Imports Jaltazo
Imports Jaltazo.Forms
Imports Jaltazo.Forms.Dialog
Imports Xunit

''' <summary>The library's jobs L1-L26 (but L6), as a program built on Jaltazo.dll calls them.</summary>
Public Class LibraryTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub

    <Fact>
    Public Sub Dialogs_AnswerAndLogErrors()
        ' The log goes to the current directory. Deleting it first means the check below reads
        ' only what this test writes.
        Dim log As String = IO.Path.Combine(Environment.CurrentDirectory, "error.log")
        If IO.File.Exists(log) Then IO.File.Delete(log)
        Using answerer As New DialogAnswerer(DialogResult.Yes)
            Assert.Equal(DialogResult.Yes, HDialog.MessageYesNo("続けますか？"))
            Try
                Throw New InvalidOperationException("壊れました")
            Catch ex As Exception
                HDialog.MessageError(ex)
            End Try
            ' Last is the error message box, whose text carries the exception message.
            Assert.Contains("壊れました", answerer.Seen.Last())
        End Using
        ' The log entry holds the message in double quotes.
        Assert.Contains("""壊れました""", IO.File.ReadAllText(log, Text.Encoding.GetEncoding(932)))

        Dim chosen As String = IO.Path.Combine(IO.Path.GetTempPath(), "chosen.csv")
        ' The file must exist for the open dialog to accept it.
        IO.File.WriteAllText(chosen, "")
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f) If IsFileDialog(f) Then AnswerFileDialog(f, chosen))
            Assert.Equal(chosen, HDialog.OpenFile("", IO.Path.GetTempPath(), "CSV"))
        End Using
        Using New DialogAnswerer(DialogResult.Cancel)
            ' A cancelled save dialog gives "".
            Assert.Equal("", HDialog.SaveFileCSV())
        End Using
    End Sub

    <Fact>
    Public Sub FunctionForm_KeysBarShiftCaptionsAndF12()
        Dim parent As New Form With {.IsMdiContainer = True}
        parent.Show()
        Dim child As New HFunctionForm
        child.FunctionKey.Key4.Text = "保存"
        Dim pressed As New List(Of Keys)
        ' F4 raises FunctionKeyClick with Keys.F4 in its event args.
        AddHandler child.FunctionKeyClick, Sub(s, e) pressed.Add(e.Keys)
        child.ShowForm(parent)
        Assert.Same(parent, child.MdiParent)
        Assert.NotNull(child.GetIcon())
        KeyDown(child, Keys.F4)
        Assert.Equal({Keys.F4}, pressed.ToArray())
        ' Holding Shift switches the key captions to their Shift set.
        KeyDown(child, Keys.Shift Or Keys.ShiftKey)
        Assert.Equal(Controls.HFunctionKeyButton.TextTypes.Shift, child.FunctionKey.TextType)
        ' A key with an image but no disabled image, and no caption, still paints.
        Render(New Controls.HFunctionKeyButton With {.Image = New Bitmap(8, 8), .Width = 62, .Height = 34})
        ' F12 closes the form.
        KeyDown(child, Keys.F12)
        Assert.True(child.IsDisposed)
    End Sub

    <Fact>
    Public Sub OptionDialog_LoadsSavesAndEscapeCancels()
        Dim events As New List(Of String)
        Dim dlg As New HOptionDialog
        AddHandler dlg.LoadSetting, Sub(s, e) events.Add("load")
        AddHandler dlg.SaveSetting, Sub(s, e) events.Add("save")
        ' DialogResult.None leaves the answering to the callback, which presses OK.
        Using New DialogAnswerer(DialogResult.None, Sub(f) CType(f, HOptionDialog).btnOk.PerformClick())
            Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        End Using
        ' The second showing is ended by Escape, which cancels.
        Using New DialogAnswerer(DialogResult.None, Sub(f) KeyDown(f, Keys.Escape))
            Assert.Equal(DialogResult.Cancel, dlg.ShowDialog())
        End Using
        ' LoadSetting fires on each showing; SaveSetting fires only for OK.
        Assert.Equal({"load", "save", "load"}, events.ToArray())
    End Sub

    <Fact>
    Public Sub ProgressAndStatusWindows()
        Dim bar As New HProgressBarForm With {.MaxValue = 10}
        bar.Show()
        bar.SetValue(3, "読込")
        ' SetValue formats the message as text(value / max 件).
        Assert.Equal("読込(3 / 10 件)", bar.Message)
        Assert.Equal(3.0F, bar.Value)
        ' 11 is above MaxValue 10, so the value stays 3.
        bar.Value = 11
        Assert.Equal(3.0F, bar.Value)
        Dim status As New HStatusBarForm
        status.Show()
        status.Message = "データベース一覧取得中..."
        Assert.Equal("データベース一覧取得中...", status.Message)
    End Sub

    <Fact>
    Public Sub Sql_DatabasesViewsTablesAndCommands()
        Using server As New SqlServerStandIn
            ' LoginMode 2 is matched below by SQL login fields: user "sa" even though none is set
            ' here, integrated security off, persist-security-info off and pooling off.
            Dim param As New Parameter.HDatabase With {.InstanceName = server.InstanceName, .DatabaseName = "master", .LoginMode = 2, .Password = "pw"}
            Dim built As New SqlConnectionStringBuilder(Jaltazo.Data.HSql.CreateConnectionString(param))
            Assert.Equal({server.InstanceName, "master", "pw", "sa", "False", "False", "False"}, {built.DataSource, built.InitialCatalog, built.Password, built.UserID, CStr(built.IntegratedSecurity), CStr(built.PersistSecurityInfo), CStr(built.Pooling)})
            ' A ";" or "key=value" in a value stays part of it, in the library and in HSqlTool.
            Dim odd As New Parameter.HDatabase With {.InstanceName = "SV1", .DatabaseName = "a;Pooling=true", .LoginMode = 2, .Password = "p;w", .UserID = "sa"}
            ' Both builders must quote values so that SqlConnectionStringBuilder reads them back
            ' whole and Pooling stays False.
            For Each text As String In {Jaltazo.Data.HSql.CreateConnectionString(odd), New HSqlTool.SettingParam().CreateConnectionString(odd)}
                built = New SqlConnectionStringBuilder(text)
                Assert.Equal({"a;Pooling=true", "p;w", "False"}, {built.InitialCatalog, built.Password, CStr(built.Pooling)})
            Next
            Dim cn As New SqlConnection(Jaltazo.Data.HSql.CreateConnectionString(param))
            cn.Open()
            Assert.False(Jaltazo.Data.HSql.ExistDatabase(cn, "Shop"))
            Assert.True(Jaltazo.Data.HSql.CreateDatabase(cn, "Shop"))
            ' Spaces around the name are ignored.
            Assert.True(Jaltazo.Data.HSql.ExistDatabase(cn, " Shop "))
            param.DatabaseName = "Shop"
            Using shop As New SqlConnection(Jaltazo.Data.HSql.CreateConnectionString(param))
                shop.Open()
                Assert.True(Jaltazo.Data.HSql.ExecuteCommand("CREATE TABLE Goods (code int, name nvarchar(20))", shop))
                Assert.True(Jaltazo.Data.HSql.ExecuteCommand("INSERT INTO Goods VALUES (1, N'りんご')", shop))
                Assert.True(Jaltazo.Data.HSql.CreateView(shop, "GoodsView", "SELECT name FROM Goods"))
                ' A second CreateView of the same name with False as the last argument returns
                ' False.
                Assert.False(Jaltazo.Data.HSql.CreateView(shop, "GoodsView", "SELECT code FROM Goods", False))
                Dim ds As New DataSet
                ' ReadTable fills a DataTable named after the view.
                Assert.True(Jaltazo.Data.HSql.ReadTable(shop, "GoodsView", ds))
                Assert.Equal("りんご", ds.Tables("GoodsView").Rows(0)("name"))
                Assert.True(Jaltazo.Data.HSql.DeleteView(shop, "GoodsView"))
                Assert.False(Jaltazo.Data.HSql.ExistView(shop, "GoodsView"))
                Assert.True(Jaltazo.Data.HSql.DeleteTable(shop, "Goods"))
                Assert.False(Jaltazo.Data.HSql.ExistTable(shop, "Goods"))
            End Using
            ' The database is dropped through the master connection, after the Shop connection is
            ' closed.
            Assert.True(Jaltazo.Data.HSql.DeleteDatabase(cn, "Shop"))
            Assert.False(Jaltazo.Data.HSql.ExistDatabase(cn, "Shop"))
            cn.Close()
        End Using
    End Sub

    <Fact>
    Public Sub GridAndDatabaseForms()
        Using server As New SqlServerStandIn
            ' HDBForm takes its connection from this settings file.
            HSerialize.Serialize(New Parameter.HDatabase With {.InstanceName = server.InstanceName, .DatabaseName = "master"}, Parameter.HDatabase.XML_FILENAME)
            Dim dbForm As New HDBForm
            Dim loaded As Boolean = False
            ' AfterLoad fires later than Show returns, so the test pumps until it has fired.
            AddHandler dbForm.AfterLoad, Sub() loaded = True
            dbForm.Show()
            Assert.True(PumpUntil(Function() loaded))
            Assert.True(dbForm.OpenDB())
            Assert.Equal(ConnectionState.Open, dbForm.Connection.State)
            dbForm.Close()
            ' Closing the form closes its connection.
            Assert.Equal(ConnectionState.Closed, dbForm.Connection.State)

            Dim gridDb As New HGridDBForm
            gridDb.Show()
            Assert.True(gridDb.OpenDB())
            gridDb.Close()
            Assert.Equal(ConnectionState.Closed, gridDb.Connection.State)
        End Using
        Dim grid As New HGridForm
        Dim initialized As Boolean = False
        ' InitializeControl fires during Show.
        AddHandler grid.InitializeControl, Sub(s, e) initialized = True
        grid.Show()
        Assert.True(initialized)
        Assert.Equal("印刷", grid.FunctionKey.Key3.Text)
        Assert.Equal(JaltazoColor.GridAlternateColor, grid.GridView.AlternatingBackColor)
    End Sub

    <Fact>
    Public Sub MainForm_MenuScreenAndToolOption()
        Dim main As New HMainForm
        main.Show()
        Application.DoEvents()
        ' The menu screen opens as the only MDI child, and its menu item is checked; clicking the
        ' item unchecks it.
        Assert.True(main.mnuFileMenu.Checked)
        Assert.IsType(Of HMenuForm)(main.MdiChildren.Single())
        main.mnuFileMenu.PerformClick()
        Assert.False(main.mnuFileMenu.Checked)
        Dim opened As New List(Of Form)
        Using New DialogAnswerer(DialogResult.Cancel, Sub(f) opened.Add(f))
            main.mnuToolOption.PerformClick()
        End Using
        ' Tool/Option opens the database settings dialog, the only form the callback saw.
        Assert.IsType(Of Tools.HSetDatabase)(opened.Single())
    End Sub

    <Fact>
    Public Sub SetDatabase_TestsTheConnectionAndRefusesEmptyFields()
        Using server As New SqlServerStandIn
            Dim messages As New List(Of String)
            Dim stillOpen As Boolean
            Using answerer As New DialogAnswerer(DialogResult.OK, Sub(f)
                                                                      ' The callback is also given message boxes, so
                                                                      ' anything other than the settings dialog is
                                                                      ' skipped.
                                                                      Dim dlg As Tools.HSetDatabase = TryCast(f, Tools.HSetDatabase)
                                                                      If dlg Is Nothing Then Return
                                                                      dlg.ibxInstanceName.Text = server.InstanceName
                                                                      dlg.ibxDatabaseName.Text = "master"
                                                                      dlg.btnTest.PerformClick()
                                                                      ' A name that does not exist makes the test button
                                                                      ' report failure.
                                                                      dlg.ibxDatabaseName.Text = "nothing"
                                                                      dlg.btnTest.PerformClick()
                                                                      ' An empty database name makes OK show a message and
                                                                      ' keep the dialog open.
                                                                      dlg.ibxDatabaseName.Text = ""
                                                                      dlg.btnOk.PerformClick()
                                                                      stillOpen = dlg.Visible
                                                                      dlg.ibxDatabaseName.Text = "master"
                                                                      ' With a name filled in again, OK saves the settings
                                                                      ' and closes with OK.
                                                                      dlg.btnOk.PerformClick()
                                                                  End Sub)
                Assert.Equal(DialogResult.OK, New Tools.HSetDatabase().ShowDialog())
                ' Skip(1) drops the first entry Seen records, leaving the three message texts
                ' checked below in order.
                messages.AddRange(answerer.Seen.Skip(1))
            End Using
            Assert.Contains("接続に成功しました。", messages(0))
            Assert.Contains("接続できませんでした。", messages(1))
            Assert.Contains("データベース名を入力してください。", messages(2))
            Assert.True(stillOpen)
            Dim saved As Object = New Parameter.HDatabase
            HSerialize.Deserialize(saved, Parameter.HDatabase.XML_FILENAME)
            Assert.Equal(server.InstanceName, CType(saved, Parameter.HDatabase).InstanceName)
        End Using
    End Sub

    <Fact>
    Public Sub InputBox_LabelAndInputTypes()
        Dim box As New Controls.HInputBox With {.LabelText = "郵便番号", .InputType = InputType.ZipCode}
        Dim other As New TextBox
        Dim f As Form = Host(box, other)
        Assert.Equal("郵便番号", box.Label.Text)
        ' ZipCode accepts digits, the hyphen and Backspace, and refuses letters.
        Assert.False(Refused(box.TextBox, "1"c))
        Assert.False(Refused(box.TextBox, "-"c))
        Assert.True(Refused(box.TextBox, "a"c))
        Assert.False(Refused(box.TextBox, ControlChars.Back))
        box.InputType = InputType.Email
        ' Email refuses a space and accepts @.
        Assert.True(Refused(box.TextBox, " "c))
        Assert.False(Refused(box.TextBox, "@"c))
        box.TextBox.Focus()
        ' SelectNextControl moves focus from inside the box to the next control on the form.
        Controls.HControl.SelectNextControl(box)
        Assert.Same(other, f.ActiveControl)
    End Sub

    <Fact>
    Public Sub Design_ColoursBackgroundAndGradient()
        Dim f As New Form
        Dim label As New Label
        Dim grid As New DataGrid
        f.Controls.AddRange({label, grid})
        ' FormDesign gives the form a background image, makes labels transparent and colours grid
        ' captions.
        HDesign.FormDesign(f)
        Assert.NotNull(f.BackgroundImage)
        Assert.Equal(Color.Transparent, label.BackColor)
        Assert.Equal(JaltazoColor.GridCaptionBackColor, grid.CaptionBackColor)
        Dim child As New Form
        ' The MDIChild type opens the form maximized.
        HDesign.FormDesign(child, HFormType.MDIChild)
        Assert.Equal(FormWindowState.Maximized, child.WindowState)
        Dim b As New Bitmap(40, 40)
        Using g As Graphics = Graphics.FromImage(b)
            ' Red is the centre colour and blue the edge colours, so the centre pixel is red and
            ' the corner pixel blue.
            Drawing.HDrawing.FillRectanglePathGradient(g, New Rectangle(0, 0, 40, 40), Color.Red, Color.Blue, Color.Blue, Color.Blue, Color.Blue)
        End Using
        Assert.True(b.GetPixel(20, 20).R > 200)
        Assert.True(b.GetPixel(1, 1).B > 150)
    End Sub

    <Fact>
    Public Sub Resource_EmbeddedBitmap()
        Dim bmp As Bitmap = HResource.GetResourceBitmap("FKey.bmp")
        ' The embedded bitmap is 64 × 32.
        Assert.Equal(New Size(64, 32), bmp.Size)
    End Sub

    <Fact>
    Public Sub TextBoxes_ByteLimitInputTypesAndBorder()
        Dim box As New HTextBox With {.MaxByteLength = 4}
        Dim plain As New HSTextBox
        Dim f As Form = Host(box, plain)
        ' MaxByteLength counts code page 932 bytes: あい is 4, so う is cut.
        box.Text = "あいう"
        Assert.Equal("あい", box.Text)
        ' abc is 3 bytes; 漢 would make 5, so it is dropped whole rather than split.
        box.Text = "abc漢"
        Assert.Equal("abc", box.Text)
        box.InputType = HControls.InputTypes.Numeric
        Assert.True(Refused(box, "a"c))
        Assert.False(Refused(box, "7"c))
        box.InputType = HControls.InputTypes.ZipCode
        ' Switching to ZipCode sets the byte limit to 8.
        Assert.Equal(8, box.MaxByteLength)
        ' HSTextBox has no border until it has focus, then shows Fixed3D.
        Assert.Equal(BorderStyle.None, plain.BorderStyle)
        plain.Focus()
        Application.DoEvents()
        Assert.Equal(BorderStyle.Fixed3D, plain.BorderStyle)
    End Sub

    <Fact>
    Public Sub LookupFields_ButtonAndMainSub()
        Dim lookup As New HTextBoxButton
        Dim pair As New HTextBoxButtonMainSub
        Dim after As New TextBox
        Dim f As Form = Host(lookup, pair, after)
        Dim raised As New List(Of String)
        AddHandler lookup.ButtonClick, Sub(s, e) raised.Add("click")
        AddHandler lookup.OnOk, Sub(s, e) raised.Add("ok")
        ' One button click raises ButtonClick and then OnOk, in that order.
        lookup.Button.PerformClick()
        Assert.Equal({"click", "ok"}, raised.ToArray())

        pair.TextBox.TextBox1.Focus()
        ' Enter in the first box of the pair moves to the second.
        KeyDown(pair.TextBox.TextBox1, Keys.Enter)
        Assert.Same(pair.TextBox.TextBox2, pair.TextBox.ActiveControl)

        ' The main/sub pair is as wide as its visible boxes.
        Dim boxes As New HTextBoxMainSub
        Host(boxes)
        ' The width is the sum of the visible boxes; hiding the second leaves only the first's
        ' width.
        Assert.Equal(boxes.TextBox1.Width + boxes.TextBox2.Width, boxes.Width)
        boxes.TextBox2.Visible = False
        Assert.Equal(boxes.TextBox1.Width, boxes.Width)
    End Sub

    <Fact>
    Public Sub EnterMovesThroughComboCheckRadioAndDatePicker()
        Dim combo As New HComboBox
        Dim check As New HCheckBox
        Dim radio As New HRadioButton With {.Checked = True}
        Dim picker As New HDateTimePicker
        Dim f As Form = Host(combo, check, radio, picker)
        combo.Focus()
        ' Enter moves forward through the four controls and wraps from the last to the first;
        ' Shift+Enter moves back.
        KeyDown(combo, Keys.Enter)
        Assert.Same(check, f.ActiveControl)
        KeyDown(check, Keys.Enter)
        Assert.Same(radio, f.ActiveControl)
        KeyDown(radio, Keys.Enter)
        Assert.Same(picker, f.ActiveControl)
        KeyDown(picker, Keys.Enter)
        Assert.Same(combo, f.ActiveControl)
        KeyDown(combo, Keys.Shift Or Keys.Enter)
        Assert.Same(picker, f.ActiveControl)
    End Sub

    <Fact>
    Public Sub HoverButtonAndTabControl()
        Dim button As New HHoverButton With {.Text = "実行"}
        Dim f As Form = Host(button)
        Dim clicks As Integer = 0
        AddHandler button.Click, Sub(s, e) clicks += 1
        button.PerformClick()
        Assert.Equal(1, clicks)
        ' Disabled with an image but no disabled image, it still paints.
        button.Image = New Bitmap(8, 8)
        button.Enabled = False
        ' Painting a disabled button with an image but no disabled image must not fail.
        Render(button)
        ' The owner-drawn tabs paint with the background of the form they sit on.
        Dim designed As New Form
        HDesign.FormDesign(designed)
        Dim onDesigned As New HTabControl With {.Width = 200, .Height = 100}
        For Each caption As String In {"一覧", "明細", "設定"}
            onDesigned.TabPages.Add(caption)
        Next
        designed.Controls.Add(onDesigned)
        designed.Show()
        onDesigned.Refresh()
        Application.DoEvents()
        ' The tabs are owner-drawn on a form with a background image; the form must still be open
        ' and usable after the paint.
        Assert.Equal(TabDrawMode.OwnerDrawFixed, onDesigned.DrawMode)
        ' Every tab is painted with the same Graphics, so the form stays open.
        Assert.True(designed.Visible AndAlso Not designed.IsDisposed)
        ' On a form without a background image the tabs take its colour.
        Dim plain As New Form With {.BackColor = Color.Lime}
        Dim onPlain As New HTabControl With {.Width = 200, .Height = 100}
        onPlain.TabPages.Add("一覧")
        plain.Controls.Add(onPlain)
        plain.Show()
        ' On a plain form, the tab area shows the form's Lime back colour.
        Assert.True(Pixels(Render(onPlain), Color.Lime) > 0)
    End Sub

    <Fact>
    Public Sub DataGrid_TabStopsRowDeleteCurrencyAndButtonColumns()
        Dim t As New DataTable("goods")
        t.Columns.Add("code")
        t.Columns.Add("memo")
        t.Columns.Add("price", GetType(Decimal))
        t.Columns.Add("pick")
        t.Rows.Add("1", "a", -1500D, "")
        t.Rows.Add("2", "b", 20D, "")
        Dim grid As New HDataGrid With {.Width = 500, .Height = 200, .DataSource = t}
        Dim style As New DataGridTableStyle With {.MappingName = "goods"}
        style.GridColumnStyles.Add(New HDataGridTextBoxColumn With {.MappingName = "code"})
        style.GridColumnStyles.Add(New HDataGridTextBoxColumn With {.MappingName = "memo", .TabStopType = HDataGridTextBoxColumn.TabStopTypes.NotStop})
        style.GridColumnStyles.Add(New HDataGridTextBoxCurrencyColumn With {.MappingName = "price", .Width = 120})
        Dim pick As New HDataGridButtonColumn("選択") With {.MappingName = "pick"}
        style.GridColumnStyles.Add(pick)
        grid.TableStyles.Add(style)
        Dim f As Form = Host(grid)

        ' Tab skips the column that does not stop.
        grid.CurrentCell = New DataGridCell(0, 0)
        SendCmdKey(grid, Keys.Tab)
        Assert.Equal(2, grid.CurrentCell.ColumnNumber)
        ' Columns scrolled out of sight are still stepped through, both ways.
        grid.Width = 150
        Application.DoEvents()
        SendCmdKey(grid, Keys.Tab)
        Assert.Equal(New DataGridCell(0, 3), grid.CurrentCell)
        grid.CurrentCell = New DataGridCell(1, 0)
        SendCmdKey(grid, Keys.Shift Or Keys.Tab)
        Assert.Equal(New DataGridCell(0, 3), grid.CurrentCell)
        grid.Width = 500

        ' The button column's button carries its label and reports a click.
        Dim clicked As Boolean = False
        AddHandler pick.Button_Click, Sub(s, e) clicked = True
        ' The column hosts one Button with its caption; it is clicked while a cell of that column
        ' is current.
        Dim button As Button = grid.Controls.OfType(Of Button).Single(Function(b) b.Text = "選択")
        grid.CurrentCell = New DataGridCell(0, 3)
        Application.DoEvents()
        button.PerformClick()
        Assert.True(clicked, "button click")

        ' A negative amount is drawn in red, unless red ink is off.
        Assert.True(Pixels(Render(grid), Color.Red) > 0, "red")
        CType(style.GridColumnStyles(2), HDataGridTextBoxCurrencyColumn).EnableRedInk = False
        Assert.Equal(0, Pixels(Render(grid), Color.Red))
        ' A preset column type is kept.
        Dim preset As New HDataGridTextBoxColumn With {.ColumnType = HDataGridTextBoxColumn.ColumnTypes.ReadOnly}
        Assert.Equal(HDataGridTextBoxColumn.ColumnTypes.ReadOnly, preset.ColumnType)

        ' Delete on a whole selected row asks first.
        Dim asked As Boolean = False
        AddHandler grid.BeforeRowDelete, Sub(s, e)
                                             asked = True
                                             e.Cancel = True
                                         End Sub
        ' A whole row is selected, so Delete raises BeforeRowDelete. The handler cancels, and the
        ' table keeps both rows.
        grid.CurrentRowIndex = 1
        grid.Select(1)
        SendCmdKey(grid, Keys.Delete)
        Assert.True(asked, "asked")
        Assert.Equal(2, t.Rows.Count)
    End Sub

    Private Shared Sub SendCmdKey(ByVal c As Control, ByVal keys As Keys)
        ' &H100 is the Windows WM_KEYDOWN message. wParam holds only the key code, with the
        ' modifiers masked off, while the full keys value, Shift included, goes as keyData.
        Dim m As Message = Message.Create(c.Handle, &H100, New IntPtr(CInt(keys And Keys.KeyCode)), IntPtr.Zero)
        ' ProcessCmdKey is protected, so it is reached by reflection. Messages are then pumped so
        ' any focus or cell change takes effect before the asserts.
        GetType(Control).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {m, keys})
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Shapes_LineRectangleEllipseRoundedRectangle()
        Dim line As New SelneMex.HLine With {.LineColor = Color.Red, .LineWidth = 3, .Width = 100, .Height = 20}
        Dim rect As New SelneMex.HRectangle With {.LineColor = Color.Blue, .LineWidth = 2, .Width = 60, .Height = 40}
        Dim ellipse As New SelneMex.HEllipse With {.LineColor = Color.Lime, .LineWidth = 2, .Width = 60, .Height = 40}
        Dim rounded As New SelneMex.HRoundedRectangle With {.LineColor = Color.Magenta, .LineWidth = 2, .Width = 60, .Height = 40}
        Dim f As Form = Host(line, rect, ellipse, rounded)
        ' Each shape must paint a good number of pixels in its own line colour; the thresholds
        ' leave room for anti-aliasing.
        Assert.True(Pixels(Render(line), Color.Red) > 50)
        Assert.True(Pixels(Render(rect), Color.Blue) > 50)
        Assert.True(Pixels(Render(ellipse), Color.Lime) > 20)
        Assert.True(Pixels(Render(rounded), Color.Magenta) > 20)
        ' With a margin and a corner radius the rounded outline sits evenly inside, and a radius
        ' of 0 gives square corners.
        rounded.Margin = 4
        rounded.CornerRadius = 5
        Dim b As Bitmap = Render(rounded)
        ' Collects the x columns that hold any magenta pixel.
        Dim xs As List(Of Integer) = Enumerable.Range(0, b.Width).Where(Function(x) Enumerable.Range(0, b.Height).Any(Function(y) b.GetPixel(x, y).ToArgb() = Color.Magenta.ToArgb())).ToList()
        ' The gap on the left and the gap on the right of the outline differ by at most 1 pixel.
        Assert.InRange(xs.First() - (b.Width - 1 - xs.Last()), -1, 1)
        rounded.CornerRadius = 0
        ' A radius of 0 must still draw the outline.
        Assert.True(Pixels(Render(rounded), Color.Magenta) > 20)
    End Sub
End Class
