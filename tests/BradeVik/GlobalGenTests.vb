Imports BradeVik

<Collection("Host settings")>
Public Class GlobalGenTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for each fact, so every test gets its own
    ''' cGlobalGen and nothing set on it carries over to the next test.
    ''' </summary>
    Private ReadOnly moGen As New cGlobalGen

    Public Sub New()
        ' Gives the BradeVik and DrateZa default log writers files of their own before any test
        ' here runs, because the exception tests read those files back through LogText.
        UseOwnLogFiles()
    End Sub

    ''' <summary>
    ''' What this thread's BradeVik log, or the log of the writer given, holds so far.
    ''' </summary>
    Private Shared Function LogText(Optional ByVal oWriter As Microsoft.VisualBasic.Logging.FileLogTraceListener = Nothing) As String
        ' With no writer given, BradeVik's default file log writer is read; pass DrateZa's writer
        ' to read that assembly's log instead.
        If oWriter Is Nothing Then oWriter = BradeVik.My.MyProject.Application.Log.DefaultFileLogWriter
        ' Flush first, or entries still buffered in the writer would be missing from the text read
        ' below.
        oWriter.Flush()
        ' FileShare.ReadWrite lets the file be opened while the writer still holds it for writing,
        ' and OpenOrCreate gives an empty string, not an exception, when nothing has been written
        ' yet.
        Using oStream As New FileStream(oWriter.FullLogFileName, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite),
              oReader As New StreamReader(oStream)
            Return oReader.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub HandleException_WritesTheLogOnlyWhenAsked()
        ' GUID suffixes make each message unique, so a match can only come from this run and not
        ' from text earlier tests left in the same log file.
        Dim sLogged As String = "logged " & Guid.NewGuid.ToString("N")
        Dim sQuiet As String = "quiet " & Guid.NewGuid.ToString("N")
        Dim oException As New cException
        Try
            Throw New InvalidOperationException(sLogged)
        Catch ex As Exception
            ' The first exception is handled with WriteToLog left at its starting value, and is
            ' expected in the log.
            oException.HandleException(ex)
        End Try
        ' With logging turned off, the second message must be absent from the log even though it
        ' was handled the same way.
        oException.WriteToLog = False
        Try
            Throw New InvalidOperationException(sQuiet)
        Catch ex As Exception
            oException.HandleException(ex)
        End Try
        Dim sLog As String = LogText()
        Assert.Contains(sLogged, sLog)
        ' The test method's name is expected too; the thrown exception's stack trace names it.
        Assert.Contains("HandleException_WritesTheLogOnlyWhenAsked", sLog)
        Assert.DoesNotContain(sQuiet, sLog)
        ' Both handlers log an exception never thrown, whose text ends with its message.
        Dim sUnthrown As String = "unthrown " & Guid.NewGuid.ToString("N")
        oException.WriteToLog = True
        ' An exception that was never thrown has no stack trace, yet its message must still reach
        ' the log.
        oException.HandleException(New InvalidOperationException(sUnthrown))
        Assert.Contains(sUnthrown, LogText())
        ' DrateZa's cException is expected to behave the same but writes to DrateZa's own default
        ' writer, which is why that writer's file is read separately.
        Call New DrateZa.cException().HandleException(New InvalidOperationException(sUnthrown))
        Assert.Contains(sUnthrown, LogText(DrateZa.My.MyProject.Application.Log.DefaultFileLogWriter))
    End Sub

    <Fact>
    Public Sub QuotedString_QuotesTextAndDoublesItsQuotes()
        ' Each single quote inside is doubled and the whole is wrapped in single quotes; numeric
        ' text is quoted as well, not left bare.
        Assert.Equal("'O''Brien''s'", moGen.QuotedString("O'Brien's"))
        Assert.Equal("'12.5'", moGen.QuotedString("12.5"))
    End Sub

    <Fact>
    Public Sub QuotedString_GivesNullForBlankAndTrimsUnlessTold()
        ' Nothing and whitespace-only text both give the bare word Null, without quotes.
        Assert.Equal("Null", moGen.QuotedString(Nothing))
        Assert.Equal("Null", moGen.QuotedString("   "))
        Assert.Equal("'a b'", moGen.QuotedString("  a b "))
        ' The second argument True keeps the leading and trailing spaces that are otherwise
        ' trimmed.
        Assert.Equal("'  a b '", moGen.QuotedString("  a b ", True))
    End Sub

    <Fact>
    Public Sub CInt1_AndItsKin_ConvertTextAndGiveZeroForBlankOrNonNumbers()
        ' 3.7 gives 4 and 2.5 gives 2, as rounding half to even would.
        Assert.Equal(4, moGen.CInt1("3.7"))
        Assert.Equal(2, moGen.CInt1("2.5"))
        ' Blank or non-numeric text gives 0 rather than throwing.
        Assert.Equal(0, moGen.CInt1(""))
        Assert.Equal(0, moGen.CInt1("abc"))
        ' CLng1 takes values past the Integer range.
        Assert.Equal(12345678901L, moGen.CLng1("12345678901"))
        Assert.Equal(1.25, moGen.CDbl1("1.25"))
        Assert.Equal(0.5F, moGen.CSng1("0.5"))
        Assert.Equal(0.0F, moGen.CSng1("x"))
        Assert.Equal(#3/1/2024#, moGen.cDate1("2024-03-01"))
        ' Text that is not a date gives Date.MinValue instead of an error.
        Assert.Equal(Date.MinValue, moGen.cDate1("no date"))
        Assert.True(moGen.cBool1("True"))
        ' Empty text reads as False.
        Assert.False(moGen.cBool1(""))
    End Sub

    <Fact>
    Public Sub CInt1_AndCBool1_ThrowForWhatTheyCannotConvert()
        ' The leniency covers only text that is not a number: numeric text beyond Integer range
        ' still throws OverflowException, and cBool1 throws InvalidCastException for "yes" rather
        ' than reading it as True.
        Assert.Throws(Of OverflowException)(Function() moGen.CInt1("99999999999"))
        Assert.Throws(Of InvalidCastException)(Function() moGen.cBool1("yes"))
    End Sub

    ''' <summary>
    ''' One table of one row: Qty holds the text "3.7", Made is typed Date, Note is DBNull, and the
    ''' other columns are untyped and default to String.
    ''' </summary>
    Private Shared Function OneRowDataSet() As DataSet
        Dim ds As New DataSet
        Dim dt As DataTable = ds.Tables.Add("Items")
        dt.Columns.Add("Name")
        dt.Columns.Add("Qty")
        dt.Columns.Add("Made", GetType(Date))
        dt.Columns.Add("Done")
        dt.Columns.Add("Note")
        ' By index: 0 is Name, 1 is Qty and 3 is Done.
        dt.Rows.Add("Bolt", "3.7", #3/1/2024#, "True", DBNull.Value)
        Return ds
    End Function

    <Fact>
    Public Sub DataSet_GetFieldValue_ReadsTheFirstTableByIndexOrName()
        Dim ds As DataSet = OneRowDataSet()
        Dim sValue As String = Nothing, iValue As Integer, lValue As Long, nValue As Single
        Dim dtValue As Date, bValue As Boolean
        ' The overload is chosen by the type of the ByRef target; the column is given by index or
        ' by name, always from the first table.
        moGen.DataSet_GetFieldValue(sValue, ds, 0, 0)
        Assert.Equal("Bolt", sValue)
        moGen.DataSet_GetFieldValue(sValue, ds, 0, "Note")
        ' DBNull becomes an empty string.
        Assert.Equal("", sValue)
        moGen.DataSet_GetFieldValue(iValue, ds, 0, "Qty")
        ' The same "3.7" gives 4 as Integer, 4 as Long through index 1, and stays 3.7 as Single.
        Assert.Equal(4, iValue)
        moGen.DataSet_GetFieldValue(lValue, ds, 0, 1)
        Assert.Equal(4L, lValue)
        moGen.DataSet_GetFieldValue(nValue, ds, 0, "Qty")
        Assert.Equal(3.7F, nValue)
        moGen.DataSet_GetFieldValue(dtValue, ds, 0, "Made")
        Assert.Equal(#3/1/2024#, dtValue)
        moGen.DataSet_GetFieldValue(bValue, ds, 0, 3)
        Assert.True(bValue)
    End Sub

    <Fact>
    Public Sub DataSet_GetFieldValue_OnAMissingRow_ClearsOnlyTextAndIntegers()
        Dim ds As DataSet = OneRowDataSet()
        Dim sValue As String = "old", iValue As Integer = 7, lValue As Long = 7
        Dim dtValue As Date = #1/2/2003#, bValue As Boolean = True
        ' Row 5 lies past the single row, and the date read gets no DataSet at all; afterwards
        ' only the String and Integer targets are reset, to "" and 0, while the Long, Date and
        ' Boolean ones keep what they held.
        moGen.DataSet_GetFieldValue(sValue, ds, 5, 0)
        moGen.DataSet_GetFieldValue(iValue, ds, 5, "Qty")
        moGen.DataSet_GetFieldValue(lValue, ds, 5, 1)
        moGen.DataSet_GetFieldValue(dtValue, Nothing, 0, "Made")
        moGen.DataSet_GetFieldValue(bValue, ds, 5, 3)
        Assert.Equal("", sValue)
        Assert.Equal(0, iValue)
        Assert.Equal(7L, lValue)
        Assert.Equal(#1/2/2003#, dtValue)
        Assert.True(bValue)
    End Sub

    <Fact>
    Public Sub SetFontForAllControls_ChangesEveryChildAndKeepsOnlyBold()
        ' The label and text box sit inside a panel, so passing shows that children of children
        ' are reached; the button is a direct child.
        Using oForm As New Form, oPanel As New Panel, lblBold As New Label, txtItalic As New TextBox, btnTop As New Button
            lblBold.Font = New Font(lblBold.Font, FontStyle.Bold)
            txtItalic.Font = New Font(txtItalic.Font, FontStyle.Italic)
            oPanel.Controls.AddRange({lblBold, txtItalic})
            oForm.Controls.AddRange({oPanel, btnTop})
            Dim oFormFont As Font = oForm.Font
            ' The family stays the form's own and the size becomes 15.
            moGen.SetFontForAllControls(oForm, oFormFont.Name, 0, 15)
            Assert.Equal(15, btnTop.Font.Size)
            Assert.Equal(15, lblBold.Font.Size)
            ' The bold label stays bold at the new size, but italic is dropped to Regular, so Bold
            ' is the only style kept.
            Assert.Equal(FontStyle.Bold, lblBold.Font.Style)
            Assert.Equal(FontStyle.Regular, txtItalic.Font.Style)
            ' The form's own Font object is expected to be untouched; only the controls under it
            ' change.
            Assert.Same(oFormFont, oForm.Font)
        End Using
    End Sub

    <Fact>
    Public Sub ClearCaptionsAndTooltips_ClearsTheFormAndItsDirectChildren()
        Using oForm As New Form With {.Text = "Caption"}, oPanel As New Panel, lblInner As New Label With {.Text = "inner"},
              btnTop As New Button With {.Text = "Top"}
            oPanel.Controls.Add(lblInner)
            oForm.Controls.AddRange({oPanel, btnTop})
            ' Only the form and its direct children are cleared, so the label nested in the panel
            ' keeps its text.
            moGen.ClearCaptionsAndTooltips(oForm)
            Assert.Equal("", oForm.Text)
            Assert.Equal("", btnTop.Text)
            Assert.Equal("inner", lblInner.Text)
        End Using
        ' DrateZa's twin clears the tooltips of the form's own ToolTip
        Using oTipForm As New TipForm, btnTip As New Button
            oTipForm.Controls.Add(btnTip)
            ' The ToolTip can be reached only through the form's private components field; the
            ' empty result shows DrateZa's version finds it there.
            oTipForm.oTip.SetToolTip(btnTip, "hint")
            Call New DrateZa.cGlobalGen().ClearCaptionsAndTooltips(oTipForm)
            Assert.Equal("", oTipForm.oTip.GetToolTip(btnTip))
        End Using
    End Sub

    ''' <summary>
    ''' A form as its designer makes it: the ToolTip sits in the private components container.
    ''' </summary>
    Private Class TipForm
        Inherits Form
        ''' <summary>
        ''' Field initialisers run in declaration order, so the container already exists when oTip
        ''' is created with it.
        ''' </summary>
        Private components As New System.ComponentModel.Container
        Friend ReadOnly oTip As New ToolTip(components)
    End Class

    <Fact>
    Public Sub GetFilename_AddsABackslashOnlyWhenMissing()
        ' A backslash is added only when the folder lacks one; an empty folder still gives a
        ' leading backslash.
        Assert.Equal("C:\Data\a.txt", moGen.GetFilename("C:\Data", "a.txt"))
        Assert.Equal("C:\Data\a.txt", moGen.GetFilename("C:\Data\", "a.txt"))
        Assert.Equal("\a.txt", moGen.GetFilename("", "a.txt"))
    End Sub
End Class
