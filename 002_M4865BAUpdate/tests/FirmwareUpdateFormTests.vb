' Drives the real FirmwareUpdateForm, shown under a display, through the VXI-11 stand-in with a
' unit file of each test's own. The tests share the unit file and the current directory, so they
' stay in this one class, which xunit runs one test at a time.
Public Class FirmwareUpdateFormTests
    Implements IDisposable

    ''' <summary>
    ''' The identity fields are company, model, serial number, revision and date code; date code
    ''' 230415 is older than the form's 240122, so a link reports that this unit needs updating.
    ''' </summary>
    Const OldUnit As String = "ICS, 4865B, 1234, 00.13, 230415"
    Const Mac As String = "020000A1B2C3"
    ''' <summary>
    ''' GetTempFileName creates the file at once; the constructor fills it, Dispose deletes it, and
    ''' a test may delete it sooner to leave no unit attached.
    ''' </summary>
    Private ReadOnly unitFile As String = Path.GetTempFileName()
    Private ReadOnly form As FirmwareUpdateForm
    ''' <summary>
    ''' This timer ticks on the UI thread, so its ticks also run inside the message loop of a modal
    ''' box while PerformClick is still waiting on it.
    ''' </summary>
    Private WithEvents answerTimer As New Timer With {.Interval = 100}
    Private answer As DialogResult
    Private asked As String

    Public Sub New()
        ' The library reads this variable on every call, so it must be set before the form is
        ' built and first queries the unit.
        Environment.SetEnvironmentVariable("VXI11_UNIT_FILE", unitFile)
        ' Image files are looked up by name in the working directory, so this folder makes them
        ' present and the temp folder makes them missing.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        WriteUnit(OldUnit)
        form = New FirmwareUpdateForm()
        ' Show, not ShowDialog, returns at once and leaves a live form whose buttons the tests can
        ' click.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Dispose()
        form.Dispose()
        File.Delete(unitFile)
    End Sub

    Private Sub WriteUnit(ByVal identity As String, Optional ByVal address As String = "169.254.48.65")
        File.WriteAllLines(unitFile, {address, identity, Mac})
    End Sub

    ' Answers the message boxes that the form shows next, as a user would, and keeps their text.
    Private Sub AnswerWith(ByVal result As DialogResult)
        answer = result
        ' Titles are appended with a ";" after each, so one box gives "Warning;".
        asked = ""
        ' The timer is not stopped here, so every later modal box in the test gets the same
        ' answer.
        answerTimer.Start()
    End Sub

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
            ' Progress_frm closes itself when its bar is full, so only the other modal forms are
            ' answered.
            If box.Modal AndAlso Not TypeOf box Is Progress_frm Then
                asked &= box.Text & ";"
                box.DialogResult = answer
            End If
        Next
    End Sub

    ' Lets Timer2 tick at once and waits for its keep-alive to set ErrorCode.
    Private Function KeepAliveError() As Short
        ' -1 marks that no keep-alive has run yet; the loop waits until Timer2 replaces it.
        form.ErrorCode = -1
        form.Timer2.Interval = 50
        Dim until As Date = Now.AddSeconds(5)
        ' The five-second limit returns -1 if no tick comes, so the test fails instead of hanging.
        Do While form.ErrorCode = -1 And Now < until
            ' DoEvents pumps messages on this thread, which is where Timer2's Tick runs.
            Application.DoEvents()
        Loop
        Return form.ErrorCode
    End Function

    <Fact>
    Public Sub StartOpensTheWindowFromItsResources()
        Assert.Equal("VXI-11  Auto Update Program", form.Text)
        Assert.Equal("Firmware Update for Contoso Model 4865B", form.txtModel.Text)
        Assert.Equal(form.rev, form.txtRev.Text)
        Assert.NotNull(form.ImageLogo.Image)
        Assert.NotNull(form.Icon)
        Assert.Equal("169.254.48.65", form.combSrvrs.Text)
        Assert.True(form.cmdLink.Enabled)
    End Sub

    <Fact>
    Public Sub FindServersListsAndSelectsTheUnit()
        form.cmdFindSrvrs.PerformClick()
        ' findVXIserver gives a name for index 0 and -1 from index 1 on, so exactly one server is
        ' listed.
        Assert.Equal({"169.254.48.65"}, form.combSrvrs.Items.Cast(Of String))
        Assert.Equal("169.254.48.65", form.combSrvrs.Text)
        Assert.StartsWith("FindServers:  1 server found", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub CreateLinkSaysWhetherTheFirmwareNeedsUpdating()
        form.cmdLink.PerformClick()
        Assert.Equal(OldUnit & vbCrLf & "Mac Address = " & Mac, form.txtSvrResp.Text)
        Assert.StartsWith("Current firmware needs updating", form.txtResults.Text)
        Assert.True(form.cmdLdFlash.Enabled)

        WriteUnit("ICS, 4865B, 1234, 00.14, 240122")
        form.cmdLink.PerformClick()
        ' Equal date codes, 240122 against 240122, still leave Prgm Flash enabled.
        Assert.StartsWith("Current firmware is already at date code  240122", form.txtResults.Text)
        Assert.True(form.cmdLdFlash.Enabled)

        WriteUnit("ICS, 4865B, 1234, 00.14, 250101")
        ' A unit dated 250101 is newer; answering No to the warning keeps Prgm Flash disabled.
        AnswerWith(DialogResult.No)
        form.cmdLink.PerformClick()
        Assert.Equal("Warning;", asked)
        Assert.StartsWith("Current firmware is newer than date code  240122", form.txtResults.Text)
        Assert.False(form.cmdLdFlash.Enabled)
    End Sub

    <Fact>
    Public Sub CreateLinkStopsOnTheWrongUnitOrAddress()
        ' A unit of another model is linked to, but nothing of it is shown and Prgm Flash stays off.
        WriteUnit("ICS, 4866B, 1234, 00.13, 230415")
        form.cmdLink.PerformClick()
        Assert.Equal("", form.txtSvrResp.Text)
        Assert.False(form.cmdLdFlash.Enabled)

        WriteUnit("XYZ, 4865B, 1234, 00.13, 230415")
        form.cmdLink.PerformClick()
        Assert.Equal("This does not appear to be a Contoso unit", form.txtResults.Text)

        WriteUnit(OldUnit, "169.254.48.66")
        form.cmdLink.PerformClick()
        ' initConfig returns 3 because the combo still holds .65 while the unit file now says .66.
        Assert.Equal("InitConfig link error 3 - Retry", form.txtError.Text)

        form.cmdFindSrvrs.PerformClick()
        form.cmdLink.PerformClick()
        Assert.StartsWith("Wrong server selected", form.txtError.Text)
        Assert.True(form.txtError.Visible)

        ' With no unit attached, Find Servers clears the address and lists nothing.
        File.Delete(unitFile)
        form.cmdFindSrvrs.PerformClick()
        form.cmdLink.PerformClick()
        Assert.Equal("No server selected - Select server and Retry", form.txtError.Text)
    End Sub

    <Fact>
    Public Sub ProgramFlashUpdatesTheUnitAndVerifiesIt()
        form.cmdLink.PerformClick()
        AnswerWith(DialogResult.OK)
        form.cmdLdFlash.PerformClick()
        Assert.Equal("WARNING!;", asked)
        Assert.EndsWith("the ID String has been updated and verified." & vbCrLf & "You may now exit this program.", form.txtResults.Text)
        ' Only the revision field changes, 00.13 to 00.14; the date code and MAC are written back
        ' as they were.
        Assert.Equal({"169.254.48.65", "ICS, 4865B, 1234, 00.14, 230415", Mac}, File.ReadAllLines(unitFile))
    End Sub

    <Fact>
    Public Sub ProgramFlashStopsWhenAnImageIsMissingOrAWriteFails()
        ' No image file is there, so flash_file_internal returns 5 for the first one.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        form.cmdLink.PerformClick()
        AnswerWith(DialogResult.OK)
        form.cmdLdFlash.PerformClick()
        Assert.Equal("Boot Block Program Error 5.  M9000BootRel0.bin missing or not found", form.txtError.Text)
        Assert.EndsWith("Flash update failed, exiting update routine.", form.txtResults.Text)

        ' The link is lost before the revision is written back, as Prgm Flash would call it.
        disconnectEth488(0)
        form.UpdateState = 3
        form.WriteRevision()
        ' With the link closed, fw_revision returns 6.
        Assert.Equal("FW_Revision failed read, Error 6", form.txtError.Text)
        Assert.NotEqual(3, form.UpdateState)
    End Sub

    <Fact>
    Public Sub ExitWarnsFirstWhenChangesAreUnsaved()
        form.cmdLink.PerformClick()
        ' Writing the revision leaves changes not yet committed, so the first Exit only warns.
        form.WriteRevision()
        form.cmdExit.PerformClick()
        Assert.EndsWith("Press EXIT again to exit without saving changes", form.txtResults.Text)
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub KeepAliveQueriesTheOpenLink()
        form.Relink()
        Assert.Equal(0, KeepAliveError())
        disconnectEth488(0)
        ' After disconnectEth488 the link number no longer matches, so the keep-alive's call
        ' returns 4.
        Assert.Equal(4, KeepAliveError())
    End Sub

End Class
