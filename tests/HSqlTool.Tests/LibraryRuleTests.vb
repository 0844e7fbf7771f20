Imports System.Text
Imports Jaltazo
Imports Xunit

''' <summary>The rules the library's jobs rest on: byte strings, dates, tax, settings files, CSV, DBNull, folders, methods by name.</summary>
Public Class LibraryRuleTests

    <Fact>
    Public Sub HString_ByteFunctionsOnMixedWidthText()
        ' Lengths count in code page 932 bytes: a=1, あ=2, い=2, b=1, so 6.
        Assert.Equal(6, HString.LenB("aあいb"))
        ' MidB takes a 1-based start byte and a byte count. From byte 3 of six, asking for 10
        ' gives only the 4 that exist.
        Assert.Equal("cdef", HString.MidB("abcdef", 3, 10))
        Assert.Equal("cd", HString.MidB("abcdef", 3, 2))
        ' In "aあいb", bytes 2–3 are あ; with no count, byte 4 on gives い (4–5) and b (6).
        Assert.Equal("あ", HString.MidB("aあいb", 2, 2))
        Assert.Equal("いb", HString.MidB("aあいb", 4))
        ' A cut inside a double-byte character leaves that character out.
        Assert.Equal("abcde", HString.MidB("abcde漢", 1, 6))
        Assert.True(HString.IsHankaku("abcｱ"))
        Assert.False(HString.IsHankaku("abcあ"))
        ' The quotes around the whole value are stripped; the comma inside stays.
        Assert.Equal("x,y", HString.RemoveDoubleQuotation("""x,y"""))
    End Sub

    <Fact>
    Public Sub HDateTime_IcubeDaysEraWeekdayAndClosingPeriods()
        ' Day 0 of the count is 1990-01-01, returned as a Short; the round trip below checks a
        ' leap day.
        Assert.Equal(0S, HDateTime.DateToIcube(New Date(1990, 1, 1)))
        Assert.Equal(New Date(2024, 2, 29), HDateTime.IcubeToDate(HDateTime.DateToIcube(New Date(2024, 2, 29))))
        Assert.Equal("平成", HDateTime.GetWarekiName(New Date(2003, 4, 1)))
        ' 2003 is year 15 of the era named above, given as text.
        Assert.Equal("15", HDateTime.GetWarekiYear(New Date(2003, 4, 1)))
        Assert.Equal("金曜", HDateTime.DayOfWeekString(New Date(2024, 3, 1)))
        ' Closing on the 20th: the period of a January date runs from December 21 of the year before.
        Dim first, last As Date
        ' A January 10 date with closing on the 20th falls in the period Dec 21 to Jan 20.
        HDateTime.GetShimebiFirstEndDay(New Date(2024, 1, 10), 20, first, last)
        Assert.Equal({New Date(2023, 12, 21), New Date(2024, 1, 20)}, {first, last})
        ' Closing at month end (31), one month on from January 31: all of February of a leap year.
        HDateTime.GetShimebiFirstEndDay(2024, 1, 31, 31, first, last, 1)
        Assert.Equal({New Date(2024, 2, 1), New Date(2024, 2, 29)}, {first, last})
    End Sub

    <Fact>
    Public Sub HTax_RoundingModes()
        ' With the default calculation type, 98.72 comes out as 99.
        Dim tax As New HTax With {.TaxRate = 8}
        ' 1234 at 8% is 98.72.
        Assert.Equal(99D, tax.GetTax(1234))
        tax.TaxCalcType = HTax.TaxCalcTypes.RoundDown
        Assert.Equal(98D, tax.GetTax(1234))
        tax.TaxCalcType = HTax.TaxCalcTypes.RoundUp
        ' 1201 × 8% = 96.08, which rounds up to 97.
        Assert.Equal(97D, tax.GetTax(1201))
        ' 1000 incl. 8% is 925.93 before tax.
        Dim included As Decimal
        ' Under RoundUp, 1000 / 1.08 = 925.93 gives 926; the tax included is 1000 − 926 = 74,
        ' returned through the ByRef argument.
        Assert.Equal(926D, tax.GetKingakuFromTotal(1000, included))
        Assert.Equal(74D, included)
        tax.TaxCalcType = HTax.TaxCalcTypes.Round
        ' Round also gives 926 from 925.93, while RoundDown gives 925.
        Assert.Equal(926D, tax.GetKingakuFromTotal(1000))
        tax.TaxCalcType = HTax.TaxCalcTypes.RoundDown
        Assert.Equal(925D, tax.GetKingakuFromTotal(1000))
    End Sub

    <Fact>
    Public Sub HSerialize_RoundTripWithAndWithoutPasswordEncryption()
        Dim plain As New Jaltazo.Parameter.HDatabase With {.InstanceName = "SRV", .DatabaseName = "Sales", .Password = "秘密pw"}
        ' Plain Serialize keeps the password as it is, and it reads back unchanged.
        HSerialize.Serialize(plain, "RulePlain.xml")
        Dim back As Object = New Jaltazo.Parameter.HDatabase
        HSerialize.Deserialize(back, "RulePlain.xml")
        Assert.Equal("秘密pw", CType(back, Jaltazo.Parameter.HDatabase).Password)

        Dim secret As New Jaltazo.Parameter.HDatabase With {.InstanceName = "SRV", .Password = "秘密pw"}
        HSerialize.SerializeDB(secret, "RuleSecret.xml")
        ' SerializeDB leaves the object's own Password as it was; only the file holds it
        ' encrypted.
        Assert.Equal("秘密pw", secret.Password)
        ' The setting folder path ends in a separator, so the file name is appended directly; the
        ' file is read as code page 932.
        Dim file As String = IO.File.ReadAllText(HEnvironment.GetSettingFolder() & "RuleSecret.xml", Encoding.GetEncoding(932))
        Assert.DoesNotContain("秘密pw", file)
        Dim restored As New Jaltazo.Parameter.HDatabase
        HSerialize.DeserializeDB(restored, "RuleSecret.xml")
        Assert.Equal("秘密pw", restored.Password)
        Assert.Equal("SRV", restored.InstanceName)
        ' Another key does not give the password back (a failed decryption is shown and gives "").
        Using New DialogAnswerer()
            Assert.NotEqual("秘密pw", HSerialize.DecryptString(HSerialize.EncryptString("秘密pw", "hksv"), "other"))
        End Using

        ' HSqlTool's encrypted binary options file gives back what was saved.
        HSqlTool.SerializeEx.SaveFile(New Jaltazo.Parameter.HDatabase With {.InstanceName = "SRV"})
        Dim options As Object = Nothing
        Assert.True(HSqlTool.SerializeEx.LoadFile(options))
        Assert.Equal("SRV", CType(options, Jaltazo.Parameter.HDatabase).InstanceName)
    End Sub

    <Fact>
    Public Sub Csv_WriteAndReadBackWithProgress()
        Dim t As New DataTable("t")
        t.Columns.Add("code")
        t.Columns.Add("name")
        For i As Integer = 1 To 4
            t.Rows.Add(CStr(i), "名前 " & i & " ")
        Next
        t.Rows.Add("5", DBNull.Value)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")
        ' True writes a header row. TrimAll trims each value, so "名前 1 " is written as "名前 1"; the
        ' inner space stays.
        Dim writer As New Jaltazo.Data.HCsvWriter(file, True) With {.TrimAll = True}
        Dim written As New List(Of Integer)
        ' Progress is percent of rows written: row i of 5 gives i × 20.
        AddHandler writer.Progress, Sub(percent, row) written.Add(percent)
        writer.WriteAll(t)
        writer.Close()
        Assert.Equal({20, 40, 60, 80, 100}, written.ToArray())
        ' The DBNull name is written as an empty field.
        Assert.Equal({"code,name", "1,名前 1", "2,名前 2", "3,名前 3", "4,名前 4", "5,"}, IO.File.ReadAllLines(file, Encoding.GetEncoding(932)))

        ' True reads the first line as column names.
        Dim reader As New Jaltazo.Data.HCsvReader(file, True)
        Dim read As New DataTable
        Dim progress As New List(Of Integer)
        AddHandler reader.Progress, Sub(percent, row) progress.Add(percent)
        reader.ReadAll(read)
        reader.Close()
        IO.File.Delete(file)
        Assert.Equal({"code", "name"}, read.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(5, read.Rows.Count)
        Assert.Equal("名前 3", read.Rows(2)("name"))
        ' The reader measures against all lines of the file, header included.
        Assert.Equal({17, 33, 50, 67, 83}, progress.ToArray())

        ' A quoted field keeps its comma.
        IO.File.WriteAllLines(file, {"code,name", "1,""山田, 太郎""", "2,x"}, Encoding.GetEncoding(932))
        reader = New Jaltazo.Data.HCsvReader(file, True)
        read = New DataTable
        reader.ReadAll(read)
        reader.Close()
        ' The four cell values in row order show the quoted field kept its comma and was split
        ' from its row correctly.
        Assert.Equal({"1", "山田, 太郎", "2", "x"}, read.Rows.Cast(Of DataRow).SelectMany(Function(r) r.ItemArray.Cast(Of String)).ToArray())

        ' Without TrimAll, a Guid column is written as its text too.
        Dim ids As New DataTable("ids")
        ids.Columns.Add("id", GetType(Guid))
        Dim id As Guid = Guid.NewGuid()
        ids.Rows.Add(id)
        ' No header argument, so the file holds only the data line; the Guid is written as its
        ' ToString text.
        Dim plain As New Jaltazo.Data.HCsvWriter(file)
        plain.WriteAll(ids)
        plain.Close()
        Assert.Equal({id.ToString()}, IO.File.ReadAllLines(file))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub HDb_ConvertsValuesAndDBNull()
        ' A DBNull gives the default passed in.
        Assert.Equal("x", Jaltazo.Data.HDb.dbStr(DBNull.Value, "x"))
        ' Trailing spaces are trimmed.
        Assert.Equal("ab", Jaltazo.Data.HDb.dbStr("ab  "))
        Assert.Equal(7, Jaltazo.Data.HDb.dbInt(DBNull.Value, 7))
        ' 2.5 comes back as 2.
        Assert.Equal(2, Jaltazo.Data.HDb.dbInt(2.5))
        ' A blank string gives 0.
        Assert.Equal(0L, Jaltazo.Data.HDb.strLng("  "))
        Assert.Equal(12L, Jaltazo.Data.HDb.strLng("12"))
        Assert.Equal(1.5D, Jaltazo.Data.HDb.dbDec("1.5"))
        ' -1 (True in VB) is turned into 1.
        Assert.Equal(1, Jaltazo.Data.HDb.dbBoolValue(-1))
        Assert.Equal(3, Jaltazo.Data.HDb.dbBoolValue(DBNull.Value, 3))
        Assert.False(Jaltazo.Data.HDb.dbBool(DBNull.Value))
        ' DBNull gives today; only the date part is compared, so the time of day does not matter.
        Assert.Equal(Now.Date, Jaltazo.Data.HDb.dbDate(DBNull.Value).Date)
    End Sub

    <Fact>
    Public Sub HEnvironment_FoldersBesideTheProgramFolder()
        ' The expected folders sit beside the program folder, under its parent.
        Dim parent As String = IO.Path.GetDirectoryName(Application.StartupPath.TrimEnd("/"c))
        Assert.Equal(parent & "/Setting\", HEnvironment.GetSettingFolder())
        Dim work As String = HEnvironment.GetEnvironmentFolder(HEnvironment.FolderTypes.Work)
        Assert.Equal(parent & "/Work\", work)
        ' The Work folder is removed first so the next asserts can show the create flag at work.
        If IO.Directory.Exists(work) Then IO.Directory.Delete(work)
        Assert.False(IO.Directory.Exists(work))
        ' Only with True as the second argument does the call create the folder.
        HEnvironment.GetEnvironmentFolder(HEnvironment.FolderTypes.Work, True)
        Assert.True(IO.Directory.Exists(work))
        Assert.Equal(parent & "/Export\", HEnvironment.GetEnvironmentFolder(HEnvironment.FolderTypes.ExportFolder))
        ' MyDocuments gets a trailing backslash like the others.
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\", HEnvironment.GetEnvironmentFolder(HEnvironment.FolderTypes.PC_MyDocuments))
    End Sub

    <Fact>
    Public Sub HApplication_RunsAMethodOfAClassInADllByName()
        Dim dll As String = IO.Path.Combine(Application.StartupPath, "Jaltazo.dll")
        ' Loads the dll, makes an HTax, and calls GetTax(1000); the default rate gives 50.
        Assert.Equal(50D, HApplication.ExecuteMethod(dll, "HTax", "GetTax", New Object() {1000D}))
        ' A dll that does not exist gives Nothing rather than an exception.
        Assert.Null(HApplication.ExecuteMethod(IO.Path.Combine(Application.StartupPath, "none.dll"), "HTax", "GetTax", New Object() {1000D}))
    End Sub
End Class
