''' <summary>
''' Builds a row filter for one column from the column's name, its .NET type and an operator and
''' value picked by the user. The caller fills ColumnName and ColumnType before the dialog loads. A
''' one-shot timer tick then maps the type to a ColumnDataTypes category, fills the operator list
''' for that category and draws the first preview. Later operator or value changes rebuild the
''' preview in txtFilterString, and the SaveSetting handler copies it into FilterString. Numeric
''' columns get bare values, other types get quoted values with doubled quotes, and text matches use
''' LIKE with * wildcards.
''' </summary>
Public Class FilterValueDialog
    Public FilterValue As String = ""
    Public ColumnName As String = ""
    ''' <summary>
    ''' Defaults to String, so a caller that never sets ColumnType gets the text operators and
    ''' quoted values.
    ''' </summary>
    Public ColumnType As System.Type = System.Type.GetType("System.String")
    Public FilterString As String = ""
    ''' <summary>
    ''' Stays False until the operator list is filled and the first preview is built. Items.Add and
    ''' SelectedIndex = 0 fire the change handlers before then, and this flag makes those handlers
    ''' return early.
    ''' </summary>
    Dim LoadFlag As Boolean = False
    Public ColumnDataType As ColumnDataTypes
    Enum ColumnDataTypes
        TypeString = 0
        TypeValue = 1
        TypeDate = 2
        TypeDBNull = 3
        TypeOther = -1
    End Enum

    Private Sub FilterValueDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setup is moved to the first timer tick, after Load, so it reads ColumnName and
        ' ColumnType as they are at that point.
        Me.TimerAfterLoad.Enabled = True
    End Sub

    Private Sub TimerAfterLoad_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAfterLoad.Tick
        ' Turned off first so setup runs only once, even if an exception follows.
        Me.TimerAfterLoad.Enabled = False
        Try
            Me.txtFilterColumn.Text = Me.ColumnName
            ' Stored in the field because SetFilterString reads it on every rebuild to choose
            ' quoting and the LIKE cases.
            ColumnDataType = GetColumnType()
            Select Case ColumnDataType
                Case ColumnDataTypes.TypeString
                    Me.cboOperator.Items.Add("と等しい")
                    Me.cboOperator.Items.Add("と等しくない")
                    Me.cboOperator.Items.Add("で始まる")
                    Me.cboOperator.Items.Add("で始まらない")
                    Me.cboOperator.Items.Add("で終わる")
                    Me.cboOperator.Items.Add("で終わらない")
                    Me.cboOperator.Items.Add("を含む")
                    Me.cboOperator.Items.Add("を含まない")
                    Me.cboOperator.Items.Add("NULL")
                    Me.cboOperator.Items.Add("NULL以外")
                    Me.cboOperator.Items.Add("空白またはNULL")
                    Me.cboOperator.Items.Add("空白またはNULL以外")
                Case ColumnDataTypes.TypeValue
                    Me.cboOperator.Items.Add("と等しい")
                    Me.cboOperator.Items.Add("と等しくない")
                    Me.cboOperator.Items.Add("より大きい")
                    Me.cboOperator.Items.Add("以上")
                    Me.cboOperator.Items.Add("より小さい")
                    Me.cboOperator.Items.Add("以下")
                    Me.cboOperator.Items.Add("NULL")
                    Me.cboOperator.Items.Add("NULL以外")
                Case ColumnDataTypes.TypeDate
                    Me.cboOperator.Items.Add("と等しい")
                    Me.cboOperator.Items.Add("と等しくない")
                    Me.cboOperator.Items.Add("より大きい")
                    Me.cboOperator.Items.Add("以上")
                    Me.cboOperator.Items.Add("より小さい")
                    Me.cboOperator.Items.Add("以下")
                    Me.cboOperator.Items.Add("NULL")
                    Me.cboOperator.Items.Add("NULL以外")
                Case ColumnDataTypes.TypeDBNull
                    Me.cboOperator.Items.Add("NULL")
                    Me.cboOperator.Items.Add("NULL以外")
                Case ColumnDataTypes.TypeOther
                    Me.cboOperator.Items.Add("と等しい")
                    Me.cboOperator.Items.Add("と等しくない")
            End Select
            ' Each branch adds at least two items, and GetColumnType returns only these five
            ' categories, so index 0 always exists. The change event this raises is ignored
            ' because LoadFlag is still False.
            Me.cboOperator.SelectedIndex = 0
            ' Builds the first preview directly, since the handler call just above was skipped.
            SetFilterString()
            Me.LoadFlag = True
        Catch ex As Exception
            ' LoadFlag stays False after an error, so later edits in the dialog do not rebuild the
            ' preview.
            ErrorDialog.MessageError(ex)
        End Try
    End Sub
    Private Sub FilterValueDialog_SaveSetting(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SaveSetting
        ' An empty operator list means setup did not get that far, and FilterString then keeps its
        ' earlier value.
        If Me.cboOperator.Items.Count > 0 Then
            Me.FilterString = Me.txtFilterString.Text
        End If
    End Sub

    Private Sub cboOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOperator.SelectedIndexChanged
        If Not Me.LoadFlag Then Return
        SetFilterString()
    End Sub

    Private Sub txtFilterValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilterValue.TextChanged
        If Not Me.LoadFlag Then Return
        SetFilterString()
    End Sub


    ''' <summary>
    ''' Rebuilds the whole preview from ColumnName, the operator text and the value box; nothing
    ''' from the previous preview is reused. Any exception is swallowed, and the preview keeps its
    ''' last text.
    ''' </summary>
    Private Sub SetFilterString()
        Try
            ' Re-enabled on every call so that leaving a NULL operator makes the value box usable
            ' again; the NULL cases below disable it.
            Me.txtFilterValue.Enabled = True
            ' Inside quotes each quote of the value is doubled.
            Dim quotedValue As String = Replace(Me.txtFilterValue.Text, "'", "''")
            ' Matches on the displayed label, so each Case string must equal the text added in
            ' TimerAfterLoad_Tick exactly.
            Select Case Me.cboOperator.Text
                Case "と等しい"
                    ' Numeric columns get the value unquoted and all other types get it in single
                    ' quotes, with each quote in it doubled. For example, a value of 10 gives
                    ' "Price = 10" or "Name = '10'", and O'Neil gives "Name = 'O''Neil'".
                    If Me.ColumnDataType = ColumnDataTypes.TypeValue Then
                        Me.txtFilterString.Text = Me.ColumnName & " = " & Me.txtFilterValue.Text
                    Else
                        Me.txtFilterString.Text = Me.ColumnName & " = '" & quotedValue & "'"
                    End If
                Case "と等しくない"
                    If Me.ColumnDataType = ColumnDataTypes.TypeValue Then
                        Me.txtFilterString.Text = Me.ColumnName & " <> " & Me.txtFilterValue.Text
                    Else
                        Me.txtFilterString.Text = Me.ColumnName & " <> '" & quotedValue & "'"
                    End If
                ' Only numeric columns compare unquoted. Date and other columns compare against
                ' the quoted text, for example "Created > '2020/01/01'".
                Case "より大きい"
                    If Me.ColumnDataType = ColumnDataTypes.TypeValue Then
                        Me.txtFilterString.Text = Me.ColumnName & " > " & Me.txtFilterValue.Text
                    Else
                        Me.txtFilterString.Text = Me.ColumnName & " > '" & quotedValue & "'"
                    End If
                Case "以上"
                    If Me.ColumnDataType = ColumnDataTypes.TypeValue Then
                        Me.txtFilterString.Text = Me.ColumnName & " >= " & Me.txtFilterValue.Text
                    Else
                        Me.txtFilterString.Text = Me.ColumnName & " >= '" & quotedValue & "'"
                    End If
                Case "より小さい"
                    If Me.ColumnDataType = ColumnDataTypes.TypeValue Then
                        Me.txtFilterString.Text = Me.ColumnName & " < " & Me.txtFilterValue.Text
                    Else
                        Me.txtFilterString.Text = Me.ColumnName & " < '" & quotedValue & "'"
                    End If
                Case "以下"
                    If Me.ColumnDataType = ColumnDataTypes.TypeValue Then
                        Me.txtFilterString.Text = Me.ColumnName & " <= " & Me.txtFilterValue.Text
                    Else
                        Me.txtFilterString.Text = Me.ColumnName & " <= '" & quotedValue & "'"
                    End If
                ' The LIKE cases change the preview only for string columns. For other types the
                ' preview is left as it was, though these labels are added only for strings.
                Case "で始まる"
                    If Me.ColumnDataType = ColumnDataTypes.TypeString Then
                        ' A value of ab gives "Name LIKE 'ab*'", with the wildcard after the
                        ' value.
                        Me.txtFilterString.Text = Me.ColumnName & " LIKE '" & quotedValue & "*'"
                    End If
                Case "で始まらない"
                    If Me.ColumnDataType = ColumnDataTypes.TypeString Then
                        Me.txtFilterString.Text = Me.ColumnName & " NOT LIKE '" & quotedValue & "*'"
                    End If
                Case "で終わる"
                    If Me.ColumnDataType = ColumnDataTypes.TypeString Then
                        ' The wildcard goes before the value: ab gives "Name LIKE '*ab'".
                        Me.txtFilterString.Text = Me.ColumnName & " LIKE '*" & quotedValue & "'"
                    End If
                Case "で終わらない"
                    If Me.ColumnDataType = ColumnDataTypes.TypeString Then
                        Me.txtFilterString.Text = Me.ColumnName & " NOT LIKE '*" & quotedValue & "'"
                    End If
                Case "を含む"
                    If Me.ColumnDataType = ColumnDataTypes.TypeString Then
                        ' Wildcards on both sides: ab gives "Name LIKE '*ab*'".
                        Me.txtFilterString.Text = Me.ColumnName & " LIKE '*" & quotedValue & "*'"
                    End If
                Case "を含まない"
                    If Me.ColumnDataType = ColumnDataTypes.TypeString Then
                        Me.txtFilterString.Text = Me.ColumnName & " NOT LIKE '*" & quotedValue & "*'"
                    End If
                ' The NULL operators take no value, so the box is disabled and any text in it is
                ' ignored.
                Case "NULL"
                    Me.txtFilterString.Text = Me.ColumnName & " IS NULL"
                    Me.txtFilterValue.Enabled = False
                Case "NULL以外"
                    Me.txtFilterString.Text = Me.ColumnName & " NOT IS NULL"
                    Me.txtFilterValue.Enabled = False
                Case "空白またはNULL"
                    ' Matches nulls and empty strings; for Name this gives "Name IS NULL OR Name =
                    ' ''".
                    Me.txtFilterString.Text = Me.ColumnName & " IS NULL OR " & Me.ColumnName & " = ''"
                    Me.txtFilterValue.Enabled = False
                Case "空白またはNULL以外"
                    ' The reverse test joins both parts with AND, so a row must be neither null
                    ' nor empty.
                    Me.txtFilterString.Text = Me.ColumnName & " NOT IS NULL AND " & Me.ColumnName & " <> ''"
                    Me.txtFilterValue.Enabled = False
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Compares Type objects by reference with Is. Type.GetType returns the same runtime instance
    ''' for a given core type, so an exact match is needed. Derived or nullable wrapper types fall
    ''' to the final Else. For example, Int32 gives TypeValue, so "&gt;=" with 5 builds "Qty &gt;=
    ''' 5".
    ''' </summary>
    Private Function GetColumnType() As ColumnDataTypes
        If Me.ColumnType Is System.Type.GetType("System.String") Then
            Return ColumnDataTypes.TypeString
        ElseIf Me.ColumnType Is System.Type.GetType("System.DateTime") Then
            Return ColumnDataTypes.TypeDate
        ElseIf Me.ColumnType Is System.Type.GetType("System.Decimal") Then
            Return ColumnDataTypes.TypeValue
        ElseIf Me.ColumnType Is System.Type.GetType("System.Double") Then
            Return ColumnDataTypes.TypeValue
        ElseIf Me.ColumnType Is System.Type.GetType("System.Single") Then
            Return ColumnDataTypes.TypeValue
        ElseIf Me.ColumnType Is System.Type.GetType("System.Int64") Then
            Return ColumnDataTypes.TypeValue
        ElseIf Me.ColumnType Is System.Type.GetType("System.Int32") Then
            Return ColumnDataTypes.TypeValue
        ElseIf Me.ColumnType Is System.Type.GetType("System.Int16") Then
            Return ColumnDataTypes.TypeValue
        ElseIf Me.ColumnType Is System.Type.GetType("System.Byte[]") Then
            ' Byte arrays, Byte and Guid map to TypeOther, the same result as the final Else,
            ' which limits them to quoted equal and not-equal.
            Return ColumnDataTypes.TypeOther
        ElseIf Me.ColumnType Is System.Type.GetType("System.Byte") Then
            Return ColumnDataTypes.TypeOther
        ElseIf Me.ColumnType Is System.Type.GetType("System.Guid") Then
            Return ColumnDataTypes.TypeOther
        ElseIf Me.ColumnType Is System.Type.GetType("System.DBNull") Then
            ' A DBNull-typed column holds no real values, so only the NULL and not-NULL operators
            ' are offered.
            Return ColumnDataTypes.TypeDBNull
        Else
            Return ColumnDataTypes.TypeOther
        End If
    End Function

End Class
