' Runs a firmware update of a networked instrument over VXI-11 from one Windows Forms window, all
' on the UI thread. cmdLink_Click links to the interface at one fixed address, parses the ID
' string and MAC address into form fields, and decides whether flashing is offered.
' cmdLdFlash_Click then flashes through LdFlash, commits and reboots, relinks, writes back the
' saved serial number and MAC in WriteRevision, reboots again and verifies the new ID string and
' MAC. Steps share state through fields: ErrorCode holds the last status, Instring the last reply,
' UpdateState the progress and combSrvrs.Text the address Relink uses.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Friend Class FirmwareUpdateForm
	Inherits System.Windows.Forms.Form

	Dim BlankReply As String

    Public ServerIP As Short
    Dim server As String
    ''' <summary>
    ''' Link handles. Relink stores 1 in budlink when initConfig succeeds. cmdLink_Click and
    ''' cmdExit_Click set both handles to -1 after destroying them, and cmdReboot_Click sets both to
    ''' 0. So a later budlink &lt;&gt; 0 test in cmdLdFlash_Click is true only after a fresh Relink
    ''' has succeeded.
    ''' </summary>
    Public Linknum, budlink, udlink, LinknumI As Integer
    Public PrimaryAddress, SecondaryAddress, BackupDeviceLinkId, UpdateDeviceId As Short
    Public NewLine As String = vbCrLf
    Public CurRev, Instring As String
    ''' <summary>
    ''' ConfigChangedFlag is 0 when nothing is pending, 1 once WriteRevision has changed the unit,
    ''' and 2 after the first Exit press has warned about it. cmdReboot_Click sets it back to 0.
    ''' </summary>
    Public ConfigChangedFlag, RevisionChangedFlag, MsgSentFlg As Short
    'MsgSentFlg used by Tout and Timer2
    Public ErrorCode As Short
    Const winPictureBox As Integer = &H1EC302
    Const winCommandButton As Integer = &H1EA205
    ''' <summary>
    ''' OldIDN keeps the ID string read at link time. NewIDN is the string read back by
    ''' WriteRevision, and the final check after the second reboot must match it.
    ''' </summary>
    Public OldIDN, NewIDN As String
    Dim HTMLFiles(10) As String
    Dim HFileCnt As Short
    ''' <summary>
    ''' UpdateState is 0 at start or reset, 2 after LdFlash programs both images, and 3 after
    ''' WriteRevision finishes every write and the read-back.
    ''' </summary>
    Public UpdateState As Short
    'ThisModel is used by the update code
    Public ThisModel, SerNumStr, macaddr, userIDN As String

    Public userIDNFlg As Object
    Public Lockstate As Short
    Public FlashCnt As Integer
    Public CtlrFlg As String
    Public Company, SerNum, OldSerNum As String
    ''' <summary>
    ''' CurDate is the numeric date code parsed from the last ID field, and NewDate is the code this
    ''' tool installs; cmdLink_Click compares them. TestStateFlg is 0 when an update is needed and 1
    ''' when the unit is current or newer.
    ''' </summary>
    Public CurDate, NewDate, TestStateFlg, RebootFlg, FoundAddr As Integer
    Public addrlist(32) As Short
    ''' <summary>
    ''' Shown in txtRev when the form loads.
    ''' </summary>
    Public rev As String = "Revised N20 05-18-2023"
    Public Servercnt As Integer

    ''' <summary>
    ''' Entry point. Application.Run shows the default form instance and pumps messages until the
    ''' form closes or cmdExit_Click ends the process.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(My.Forms.FirmwareUpdateForm)
    End Sub

	''' <summary>
	''' Lists the VXI-11 interfaces found. findVXIserver(0, server) returns the count, or -1 on
	''' error, and fills server with the first entry. Each later findVXIserver(i, server) fetches
	''' the next entry into the same buffer. For a count of 3, the loop inserts entry 0, fetches 1
	''' and inserts it, fetches 2 and inserts it, then exits at i = 3 before fetching again.
	''' </summary>
	Private Sub cmdFindSrvrs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFindSrvrs.Click

		'Loads VXI-11 interface names into server list
		'sets Server Name into server name box

		txtError.Visible = False
		lblLinkErr.Visible = False
		lblLinkErr.Refresh()
		txtError.Refresh()
		combSrvrs.Items.Clear()
		combSrvrs.Text = ""
		combSrvrs.Refresh()

		txtResults.Text = "FindServers: Wait while looking for VXI-11 Interfaces"
		txtResults.Refresh()

		server = BlankReply

		'Searchs for available servers and lists them
        Dim i As Short
        Dim s As Short
		s = findVXIserver(0, server)
		If s = - 1 Then
			txtError.Text = "Find Server Error" & Str(ErrorCode) & " - Retry"
			txtError.Visible = True
			Console.Beep()
		Else
			If s = 0 Then
				txtError.Text = "No Servers found"
				txtError.Visible = True
				Console.Beep()
			Else
				For i = 1 To s
					combSrvrs.Items.Insert(i - 1, server)
					If i = s Then
						' With one server the box is filled automatically. With several the user
						' must pick one, and cmdLink_Click still refuses any address but the fixed
						' one.
						If s = 1 Then
							txtResults.Text = "FindServers: " & Str(s) & " server found"
							combSrvrs.Text = CStr(combSrvrs.Items.Item(0)) 'finds IP in server list
						Else
							txtResults.Text = "FindServers: " & Str(s) & " servers found"
                            txtResults.Text = txtResults.Text & NewLine & "Disconnect or turn off all servers not being updated"
							Console.Beep()
						End If
                        txtResults.Text = txtResults.Text & NewLine & "Select a server and press Create Link"
                        Exit For
					End If
					ErrorCode = findVXIserver(i, server)
					If ErrorCode = - 1 Then
						txtError.Text = "Find Server Fetch Error" & Str(ErrorCode) & " - Call Sam"
						txtError.Visible = True
						Console.Beep()
					End If
				Next i
				' Any count above zero enables Create Link and disables flashing and reboot until
				' a new link has checked the unit.
				cmdLink.Enabled = True
				cmdLdFlash.Enabled = False
				cmdReboot.Enabled = False
			End If
		End If

	End Sub

	''' <summary>
	''' Runs the whole update, and every stage stops the routine on failure with its message left in
	''' txtResults or txtError. A link must have been made first, because WriteRevision writes back
	''' SerNumStr and macaddr captured by cmdLink_Click. The final checks compare against NewIDN and
	''' macaddr from those earlier steps.
	''' </summary>
	Private Sub cmdLdFlash_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLdFlash.Click


        Dim answer As MsgBoxResult
        Dim MacReply As String


        answer = MsgBox("This process will replace all 4865B program files.  Any interruption or power failure during the process may damage your unit", MsgBoxStyle.OkCancel, "WARNING!")
        If answer = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        txtResults.Text = "Warning - Do not Exit this program until told to do so"
        txtResults.Refresh()
        ' Cleared so that only a successful LdFlash, which sets it to 2, lets the routine
        ' continue.
        UpdateState = 0

        'LdFlash loads M9000BootRel0.bin then M4865BRel14.bin
        Call LdFlash()
        If UpdateState <> 2 Then
            txtResults.Text = txtResults.Text & NewLine & "Flash update failed, exiting update routine."
            Exit Sub
        End If
        txtResults.Text = txtResults.Text & NewLine & "Flash_file Loaded"

        txtResults.Refresh()
        UpdateState = 3
        If UpdateState <> 3 Then
            txtResults.Text = txtResults.Text & NewLine & "HTML page load failed, exiting update routine."
            Exit Sub
        End If

        ' cmdReboot_Click commits the configuration and then reboots. It leaves ErrorCode at 0
        ' only if both succeeded.
        cmdReboot_Click(cmdReboot, New System.EventArgs()) 'system reboot
        If ErrorCode <> 0 Then
            txtResults.Text = txtResults.Text & NewLine & "Save or reboot failed, exiting update routine."
            Exit Sub
        End If
        txtResults.Text = txtResults.Text & NewLine & "Waiting for the unit to reboot"
        txtResults.Refresh()
        ' ShowDialog blocks here until the progress dialog closes, which covers the reboot time.
        Progress_frm.ShowDialog()
        ' cmdReboot_Click cleared combSrvrs.Text, and Relink reads the address from it, so the
        ' fixed address is put back before relinking.
        combSrvrs.Text = "169.254.48.65"
        Dim i As Short
        Call Tdelay(2)
        ' Makes up to five Relink attempts, about half a second apart. A successful attempt leaves
        ' budlink at 1. If none succeeds, the loop ends with i = 6, which the check below treats
        ' as failure.
        For i = 1 To 5
            txtResults.Text = txtResults.Text & NewLine & "Relinking " & Str(i)
            txtResults.Refresh()
            Call Relink()
            If budlink <> 0 Then
                Exit For
            End If
            Call Tdelay(0.5)
        Next

        If i > 5 Then
            txtResults.Text = txtResults.Text & NewLine & "Unable to relink with the UUT, exiting update routine." & Str(i) & " trys."
            Exit Sub
        End If

        txtResults.Text = txtResults.Text & NewLine & "UUT relinked - Updating revisions and saved values " & Str(i)
        txtResults.Refresh()
        Call Tdelay(1)
        ' WriteRevision writes the revision, serial number and MAC, then reads the ID string back
        ' into NewIDN. It sets UpdateState to 3 only if all of that succeeded.
        Call WriteRevision()
        If UpdateState <> 3 Then
            txtResults.Text = txtResults.Text & NewLine & "Revision update failed, exiting update routine."
            Exit Sub
        End If

        ' A second commit and reboot, so the values written by WriteRevision are saved and take
        ' effect before verification.
        cmdReboot_Click(cmdReboot, New System.EventArgs()) 'system reboot
        If ErrorCode <> 0 Then
            txtResults.Text = txtResults.Text & NewLine & "Save or reboot failed, exiting update routine."
            Exit Sub
        End If
        txtResults.Text = txtResults.Text & NewLine & "Waiting for the unit to reboot"
        txtResults.Refresh()
        Progress_frm.ShowDialog()
        combSrvrs.Text = "169.254.48.65"
        Call Tdelay(2)
        For i = 1 To 5
            txtResults.Text = txtResults.Text & NewLine & "Relinking " & Str(i)
            txtResults.Refresh()
            Call Relink()
            If budlink <> 0 Then
                Exit For
            End If
            Call Tdelay(0.5)
        Next
        If i > 5 Then
            txtResults.Text = txtResults.Text & NewLine & "Unable to relink with the UUT, exiting update routine." & Str(i) & " trys."
            Exit Sub
        End If

        ' Replaces the earlier status text instead of appending to it.
        txtResults.Text = "UUT relinked - Checking ID String" & Str(i)
        txtResults.Refresh()
        Call Tdelay(1)
        UpdateState = 0
        Instring = BlankReply
        ' After the second reboot, the read-back must equal NewIDN exactly once it is cut at its
        ' first null character.
        ErrorCode = idnReply(Instring)
        If ErrorCode <> 0 Then
            txtError.Text = "Read ID string error" & Str(ErrorCode) & " - Retry or Relink"
            txtError.Visible = True
            Console.Beep()
        Else
            Dim k As Short
            ' k > 1 trims only when text comes before the null. A null in the first position
            ' leaves the whole buffer untouched.
            k = InStr(Instring, Chr(0))
            If k > 1 Then
                Instring = Strings.Left(Instring, k - 1)
            End If
            txtResults.Text = txtResults.Text & NewLine & "ID String = " & Instring
            If Instring <> NewIDN Then
                txtError.Text = "ID String not correct"
                txtError.Visible = True
                Console.Beep()
                txtResults.Text = "NewIDN$ = " & NewIDN
                txtResults.Text = txtResults.Text & NewLine & "Instring$= " & Instring
                Exit Sub
            End If
            txtSvrResp.Text = Instring
            ' A 13-space buffer for mac_address to read into. It is cut at the first null and then
            ' compared with the 12-character macaddr captured at link time.
            MacReply = "             "
            ErrorCode = mac_address(0, MacReply)
            k = InStr(MacReply, Chr(0))
            If k > 1 Then
                MacReply = Strings.Left(MacReply, k - 1)
            End If
            If MacReply <> macaddr Then
                txtError.Text = "MAC Address not correct"
                txtError.Visible = True
                Console.Beep()
                txtResults.Text = "macaddr$ = " & macaddr
                txtResults.Text = txtResults.Text & NewLine & "Instring$= " & Instring
                Exit Sub
            Else
                txtSvrResp.Text = txtSvrResp.Text & NewLine & "Mac Address = " & macaddr
                txtSvrResp.Refresh()
            End If
            txtResults.Text = txtResults.Text & NewLine & "The unit has been reprogrammed and " & NewLine & "the ID String has been updated and verified."
            txtResults.Text = txtResults.Text & NewLine & "You may now exit this program."
        End If
    End Sub

	''' <summary>
	''' Creates the link and decides what the unit needs. Old links are destroyed first, and only
	''' the fixed address is accepted. The ID reply is split into company, model, serial number,
	''' revision and date code, and the MAC is read. The revision and date code then pick one of
	''' three outcomes: enable Prgm Flash, allow a reload, or ask before a backdated load.
	''' </summary>
	Private Sub cmdLink_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLink.Click

        Dim Quote As Integer, i As Short
        Dim CommaPos, DotPos, RevNum As Integer

        txtError.Visible = False
        lblLinkErr.Visible = False
        lblLinkErr.Refresh()
        cmdLdFlash.Enabled = False
        cmdReboot.Enabled = False

		txtResults.Text = "Please wait for link"
		txtResults.Refresh()
		UpdateState = 0
		' Any handle other than -1 is destroyed and set to -1 before disconnectEth488 closes the
		' connection, so each click starts with no link.
		If udlink <> - 1 Then
			destroy_link(udlink)
            udlink = - 1
		End If
		If budlink <> - 1 Then
			destroy_link(budlink)
            budlink = - 1
		End If
		'destroys all links
		Call disconnectEth488(0)

		' An empty box with servers in its list falls back to the first list entry.
		If combSrvrs.Text = "" And combSrvrs.Items.Count > 0 Then 'this will take first available server
			combSrvrs.Text = CStr(combSrvrs.Items.Item(0))
		End If
		server = combSrvrs.Text 'this will take the text box value as a server IP address
		If server = "" Then
			txtError.Text = "No server selected - Select server and Retry"
			txtError.Visible = True
			Console.Beep()
			Exit Sub
		End If

        ' Only the one fixed address is accepted; Relink applies the same test.
        If server <> "169.254.48.65" Then
            txtError.Text = "Wrong server selected - Correct server IP address or disconnect second server and Retry"
            txtError.Visible = True
            Console.Beep()
            Exit Sub

        End If

        ' server keeps the appended null afterwards, so the null is also part of the "Link
        ' created" text.
        server = server & Chr(0)
        'initconfig requires a null terminated string
        ErrorCode = initConfig(server)
		' initConfig reports success as 1, while the other device calls here report success as 0.
		If ErrorCode <> 1 Then
			txtResults.Text = ""
			txtError.Text = "InitConfig link error" & Str(ErrorCode) & " - Retry"
			txtError.Visible = True
			Console.Beep()
			Exit Sub
        ElseIf ErrorCode = 1 Then

            Instring = BlankReply
            ErrorCode = idnReply(Instring)
			If ErrorCode <> 0 Then
				txtError.Text = "Read ID string error" & Str(ErrorCode) & " - Retry or Relink"
				txtError.Visible = True
				Console.Beep()
				Exit Sub
			End If
			txtResults.Text = "Link created to server " & server
        End If

        ' A reply without the model string returns here with only the link message shown.
        If InStr(Instring, "4865B") = 0 Then
            Exit Sub
        End If
        Quote = InStr(Instring, Chr(0))
        If Quote > 0 Then
            Instring = Strings.Left(Instring, Quote - 1)
        End If
        txtSvrResp.Text = Instring
        txtSvrResp.Refresh()
        OldIDN = Instring


        Company = ""
        ThisModel = ""
        SerNumStr = ""
        CurRev = ""
        ' InStr returns 1 only when the prefix starts the reply, so a prefix found later in the
        ' string is rejected too.
        If InStr(Instring, "ICS") <> 1 Then
            txtResults.Text = "This does not appear to be a Contoso unit"
            Exit Sub
        End If
        If InStr(Instring, "4865B") = 0 Then
            txtResults.Text = "This unit does not appear to be an 4865B"
            Exit Sub
        End If
        ' Splits off the first four comma-separated fields. Each pass takes the text before the
        ' first comma, then restarts two characters after it, skipping the comma and the space
        ' after it. For a reply shaped "A, B, C, 01.12, 123456", the passes give Company "A",
        ' ThisModel "B", SerNumStr "C" and CurRev "01.12", and Instring is left as "123456". With
        ' fewer commas, the later fields stay empty.
        For i = 1 To 4
            Quote = Len(Instring)
            CommaPos = InStr(Instring, ",")
            If CommaPos <> 0 Then
                If i = 1 Then Company = Strings.Left(Instring, CommaPos - 1)
                If i = 2 Then ThisModel = Strings.Left(Instring, CommaPos - 1)
                If i = 3 Then SerNumStr = Strings.Left(Instring, CommaPos - 1)
                If i = 4 Then CurRev = Strings.Left(Instring, CommaPos - 1)
                ' The length given to Mid is two more than what remains, and Mid clips it, so
                ' everything after the skipped character is kept.
                Instring = Mid(Instring, CommaPos + 2, Quote - CommaPos + 1)
            End If

        Next i

        ' RevNum is the two digits after the dot. In "01.12" the dot is at position 3, so Mid
        ' gives "12" and RevNum is 12. With no dot, DotPos is 0 and the first two characters are
        ' used.
        DotPos = InStr(CurRev, ".")
        RevNum = CInt(Val(Mid(CurRev, DotPos + 1, 2)))
		' Val reads the leading number of what remains after the fourth field. A non-numeric
		' remainder gives 0, which counts as older than NewDate.
		CurDate = CInt(Val(Instring))
		NewDate = 240122 'desired code date
        If InStr(ThisModel, "4865B") = 0 Then
            txtResults.Text = "Attempting to update the wrong model number. Quitting update."
            txtResults.Text = txtResults.Text & NewLine & "Download the correct update for your model number"
            Exit Sub
        End If


        ' mac_address with 0 reads into this 12-space buffer. WriteRevision later passes 1 with
        ' the same variable to write the value back.
        macaddr = "            "
        ErrorCode = mac_address(0, macaddr)
        If ErrorCode <> 0 Then
            txtResults.Text = ""
            txtError.Text = "Mac_Address Reply error" & Str(ErrorCode) & " - Retry"
            txtError.Visible = True
            Console.Beep()
            Exit Sub
        End If
        ' The reply must be exactly 12 characters. It stays in macaddr for WriteRevision and for
        ' the final check in cmdLdFlash_Click.
        If Len(macaddr) <> 12 Then
            txtError.Text = "Mac_Address length error, S/B 12, is " & macaddr
            txtError.Visible = True
            Console.Beep()
            Exit Sub
        End If
        txtSvrResp.Text = txtSvrResp.Text & NewLine & "Mac Address = " & macaddr
        txtSvrResp.Refresh()
        Dim result As DialogResult
        ' An update is offered when the date code is older or the revision is below 14. This test
        ' runs first, so a unit already at NewDate with revision 12 still "needs updating". After
        ' WriteRevision writes "00.14", Mid gives "14" and only the date code decides.
        If NewDate > CurDate Or RevNum < 14 Then
            TestStateFlg = 0
            txtResults.Text = "Current firmware needs updating"
            txtResults.Text = txtResults.Text & NewLine & "Press Prgm Flash Button to update your unit"
            lblNeedsUpdate.Visible = True
            cmdLdFlash.Enabled = True
            Exit Sub
        End If
        ' Reached with an equal date code and a revision of 14 or more, so a reload is allowed.
        If NewDate = CurDate Then
            TestStateFlg = 1
            txtResults.Text = "Current firmware is already at date code " & Str(NewDate)
            txtResults.Text = txtResults.Text & NewLine & "Press Prgam Flash button to reload firmware or exit"
            lblCurrent.Visible = True
            cmdLdFlash.Enabled = True
            Exit Sub
        End If
        ' Remaining case: the unit's code is newer than NewDate. Prgm Flash is enabled only if the
        ' user answers Yes.
        TestStateFlg = 1
        txtResults.Text = "Current firmware is newer than date code " & Str(NewDate)
		txtResults.Text = txtResults.Text & NewLine & "Check with Contoso Engineering for latest firmware"
		Console.Beep()
		result = MessageBox.Show("This is a backdated update. Are you sure ?", "Warning", MessageBoxButtons.YesNo)
		If (result = DialogResult.Yes) Then
			txtResults.Text = txtResults.Text & NewLine & "Press Prgm Flash Button to update your unit"
			lblNeedsUpdate.Visible = True
			cmdLdFlash.Enabled = True
            Exit Sub
		End If

	End Sub

	''' <summary>
	''' Saves and reboots. cmdLdFlash_Click calls it directly and reads ErrorCode afterwards. A
	''' commit_config result of 6 gets a one-second wait, a Relink and another try, up to three
	''' attempts in all. Results 6, 6, 0 succeed on the third try, while 6, 6, 6 fail with error 6.
	''' </summary>
	Private Sub cmdReboot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        txtError.Visible = False
        ErrorCode = commit_config()
        If ErrorCode = 6 Then
            Call Tdelay(1)
            Call Relink()
            ErrorCode = commit_config()
            If ErrorCode = 6 Then
                Call Tdelay(1)
                Call Relink()
                ErrorCode = commit_config()
            End If
        End If
		If ErrorCode <> 0 Then
            txtError.Text = "Device failed to save changes, Error" & Str(ErrorCode)
			txtError.Visible = True
			Console.Beep()
			Exit Sub
		End If
		txtResults.Text = "Changes saved"
		txtResults.Refresh()
		' reboot is called only after a successful commit, so ErrorCode ends at 0 only if both
		' calls returned 0.
		ErrorCode = reboot()

		If ErrorCode <> 0 Then
			txtError.Text = "Device failed to reboot, Error" & Str(ErrorCode)
			txtError.Visible = True
			Console.Beep()
			Exit Sub
		End If
		txtResults.Text = "Changes saved"
        txtResults.Text = txtResults.Text & NewLine & "Rebooting the unit now. Wait for the LAN LED to come back on"
        txtResults.Text = txtResults.Text & NewLine & "DO NOT EXIT THIS PROGRAM UNTIL TOLD TO DO SO"
        txtResults.Refresh()
		' After the reboot the connection is dropped and the form is reset. Create Link and
		' flashing are disabled and the address box is cleared, so any caller that relinks must
		' restore combSrvrs.Text first.
		Call disconnectEth488(0)
		ConfigChangedFlag = 0
		cmdLink.Enabled = False
		cmdLdFlash.Enabled = False
		cmdReboot.Enabled = False
		cmdExit.Enabled = True
		combSrvrs.Text = ""
        ' Relink and Timer2_Tick treat 0 or -1 as "no link", while cmdLink_Click and cmdExit_Click
        ' treat -1 as "no link".
        udlink = 0
        budlink = 0

	End Sub

	''' <summary>
	''' Any edit or programmatic change to the address box enables Create Link again.
	''' </summary>
	Private Sub combSrvrs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combSrvrs.TextChanged

		'enables cmdLink after text has changed
		cmdLink.Enabled = True

	End Sub

    ''' <summary>
    ''' delaytime is an Object passed ByRef, so a literal such as 0.5 is boxed. The sum T +
    ''' delaytime is then resolved at run time, which Option Strict Off allows.
    ''' </summary>
    Private Sub Tdelay(ByRef delaytime As Object)
        Dim T As Integer

        ' CInt rounds the start to a whole second, so the real wait runs from delaytime - 0.5 to
        ' delaytime + 0.5 seconds. For example, starting at 100.4 s with a 0.5 s delay, the loop
        ' ends at 100.5 s. The loop holds the UI thread, which is why the callers call Refresh
        ' before each wait. DateAndTime.Timer starts again from 0 at midnight, so a wait that runs
        ' past midnight ends there.
        T = CInt(DateAndTime.Timer)
        Do Until DateAndTime.Timer >= T + delaytime Or DateAndTime.Timer < T - 1
        Loop

    End Sub

    ''' <summary>
    ''' Exit takes two presses when changes are pending. With ConfigChangedFlag at 1, the first
    ''' press only warns and sets the flag to 2. The next press falls through to closing the links
    ''' and ending the process. End stops the program at once, without further form events.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click

        If ConfigChangedFlag = 1 Then 'checks for unsaved changes before allowing exit
            txtResults.Text = "UUT Configuration changed.  Press REBOOT to save changes"
            txtResults.Text = txtResults.Text & NewLine & "Press EXIT again to exit without saving changes"
            txtResults.Refresh()
            ConfigChangedFlag = 2
        Else
            txtError.Visible = False
            If udlink <> - 1 Then
                destroy_link(udlink)
                udlink = -1
            End If
            If budlink <> - 1 Then
                destroy_link(budlink)
                budlink = -1
            End If
            Call disconnectEth488(0)
            End 'ends program
        End If
    End Sub

    ''' <summary>
    ''' Sets the starting state before any click: only Exit is enabled, the fixed address is in the
    ''' box, and the shared reply buffer and newline text are ready for the other handlers.
    ''' </summary>
    Private Sub FirmwareUpdateForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        OldIDN = String.Empty

        SerNumStr = String.Empty
        cmdLink.Enabled = False
        cmdLdFlash.Enabled = False
        cmdReboot.Enabled = False
        cmdExit.Enabled = True
        lblLinkErr.Visible = False
        combSrvrs.Text = "169.254.48.65"

        ' The blank, padded reply buffer. Each buffer is set to it before the call that fills it,
        ' so every call starts from blank padding.
        BlankReply = Space(100)
        NewLine = Chr(13) + Chr(10)
        txtModel.Text = "Firmware Update for Contoso Model 4865B"
        txtRev.Text = rev
        txtError.Text = ""
        txtResults.Text = ""
        UpdateState = 0

        'sets txtresults to enable to force initialization
        txtResults.Enabled = True
        txtError.Enabled = False
    End Sub

    ''' <summary>
    ''' Keep-alive tick. It contacts the unit only when nothing was sent since the previous tick,
    ''' because Tout and LdFlash set MsgSentFlg to 1 when they send. A positive udlink is locked and
    ''' then unlocked; otherwise, a positive budlink gets a bus status query. The flag is cleared on
    ''' every tick, so after any traffic one tick is skipped.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer2.Tick

        Dim lockstatus As Integer

        'keeps the ethernet port from going to sleep
        If MsgSentFlg = 0 Then
            If udlink > 0 Then
                ErrorCode = device_lock(udlink, 1, 3000)
                If ErrorCode = 0 Then
                    ErrorCode = device_unlock(udlink)
                End If
            ElseIf budlink > 0 Then
                ErrorCode = queryBusStatus(budlink, 1, lockstatus)
            End If
        End If
        MsgSentFlg = 0

    End Sub

    ''' <summary>
    ''' Sends one command and, for a query, reads the reply into Instring. The udlink parameter
    ''' hides the form field of the same name, so the link used is the caller's argument. Any write
    ''' or read failure sets ErrorCode, shows the command in txtError and returns.
    ''' </summary>
    Private Sub Tout(ByRef udlink As Integer, ByRef Outstring As String)

		Dim Cmdstr As String
        Dim Flgdata As Integer


        txtError.Visible = False
        Cmdstr = Outstring & Chr(10)
        Flgdata = &H8
        ErrorCode = device_write(udlink, Flgdata, Cmdstr)

        If ErrorCode <> 0 Then
            txtError.Text = "device Write Error" & Str(ErrorCode) & " CmdStr$= " & Outstring
            txtError.Visible = True
            Console.Beep()
			Exit Sub
		End If

        txtError.Visible = False
        MsgSentFlg = 1
        Dim j As Short
        ' The position InStr returns is used directly as the condition, so any nonzero position
        ' counts as True. A command containing "?" is treated as a query.
        If InStr(Outstring, "?") Then
            Flgdata = 128
            Instring = BlankReply
            ' The reply is read into the blank buffer, right-trimmed, and then cut before its
            ' first line feed.
            ErrorCode = device_read(udlink, Flgdata, Instring, Len(Instring), 10)
            If ErrorCode <> 0 Then
                txtError.Text = "Device Read Error" & Str(ErrorCode) & " CmdStr$= " & Outstring
                txtError.Visible = True
                Console.Beep()
                Exit Sub
            End If
            MsgSentFlg = 1
            Instring = RTrim(Instring)
            j = InStr(Instring, Chr(10)) 'isolates answer from <CR><LF>
            If j Then
                Instring = Strings.Left(Instring, j - 1)
            End If
        End If

	End Sub
	''' <summary>
	''' Programs two images in order: the boot block through flash_file_internal, then the code
	''' sector through flash_file, with a Relink before each. Error codes 5, 6 and 17 get specific
	''' messages and all others a generic one. The first failure returns with UpdateState unchanged,
	''' so cmdLdFlash_Click sees a value other than 2 and stops.
	''' </summary>
	Private Sub LdFlash()

		'Loads the boot block and then the code sector into flash
        CtlrFlg = "LAN"
        'Following code loads Boot block
        txtResults.Text = "Programming Boot Sector"
        txtResults.Refresh()
        txtError.Visible = False
        txtError.Refresh()
        Call Relink()
        txtResults.Text = "Programming Factory Boot Sector with M9000BootRel0.bin"
        txtResults.Refresh()
		ErrorCode = flash_file_internal("M9000BootRel0.bin")
		If ErrorCode <> 0 Then
			Select Case ErrorCode
				Case 5
					txtError.Text = "Boot Block Program Error" & Str(ErrorCode) & ".  M9000BootRel0.bin missing or not found"
				Case 6
					txtError.Text = "Boot Block Program Error" & Str(ErrorCode) & ".  M9000BootRel0.bin no connection"
				Case 17
					txtError.Text = "Boot Block Program Error" & Str(ErrorCode) & ".  M9000BootRel0.bin Flash verify error, flash failure or wrong flash chip"
				Case Else
					txtError.Text = "Boot Block Program Error" & Str(ErrorCode) & ".  M9000BootRel0.bin undetermined error"
			End Select
			txtError.Visible = True
			Console.Beep()
			Exit Sub
		Else
            MsgSentFlg = 1
		End If
        ' Because Tdelay rounds to whole seconds, 0.2 can mean no wait at all or about 0.6 s.
        ' Starting at 100.4 s gives T = 100, already past 100.2. Starting at 100.6 s gives T =
        ' 101, ending at 101.2.
        Call Tdelay(0.2)  'extra delay here for write to flash to settle

        'this code loads M4865BRel14.bin using flash_file
        txtResults.Text = "Programming Factory Code Sector with M4865BRel14.bin"
        txtResults.Refresh()
        Call Relink()
        ErrorCode = flash_file(201, "M4865BRel14.bin")
        If ErrorCode <> 0 Then
            Select Case ErrorCode
                Case 5
                    txtError.Text = "Code Sector Program Error" & Str(ErrorCode) & ".  M4865BRel14.bin missing or not found"
                Case 6
                    txtError.Text = "Code Sector Program Error" & Str(ErrorCode) & ".  M4865BRel14.bin no connection"
                Case 17
                    txtError.Text = "Code Sector Program Error" & Str(ErrorCode) & ".  M4865BRel14.bin Flash verify error, flash failure or wrong flash chip"
                Case Else
                    txtError.Text = "Code Sector Program Error" & Str(ErrorCode) & ".  M4865BRel14.bin undetermined error"
            End Select
            txtError.Visible = True
            Console.Beep()
            Exit Sub
        Else
            MsgSentFlg = 1
            txtResults.Text = "UUT new firmware sucessfully uploaded"
            txtResults.Refresh()
            ' UpdateState becomes 2 only here, after both images have been programmed.
            UpdateState = 2
        End If

    End Sub

    ''' <summary>
    ''' Restores identity values after flashing, and each step stops on its first failure with
    ''' UpdateState left at 2. It writes the revision string, then SerNumStr and macaddr as parsed
    ''' by cmdLink_Click, waiting one second after each of the last two. It then reads the ID string
    ''' back into NewIDN for the final check in cmdLdFlash_Click. ConfigChangedFlag is set so that
    ''' Exit warns about unsaved changes until cmdReboot_Click saves them.
    ''' </summary>
    Public Sub WriteRevision()

        'reprograms revision number, serial number and MAC address

        Dim quote1 As Integer
        txtResults.Text = "Updating revision and restoring saved variables"
        txtResults.Refresh()
        ' UpdateState goes back to 3 only when every write and the read-back succeed.
        UpdateState = 2
        Dim RevStr As String

        RevStr = "00.14"
        If RevStr <> "00.14" Then
            txtResults.Text = "WARNING - Check hardware revision, expected 00.14 but have " & RevStr
            txtResults.Refresh()
            Console.Beep()
        End If
        ErrorCode = fw_revision(1, RevStr)

        If ErrorCode <> 0 Then
            txtError.Text = "FW_Revision failed read, Error" & Str(ErrorCode)
            txtError.Visible = True
            Console.Beep()
            Exit Sub
        End If

        txtResults.Text = "Revision " & RevStr & " sucessfully written to UUT"

        ' SerNumStr comes from the ID string parsed in cmdLink_Click. If no link was made, it is
        ' still the empty string set at load.
        ErrorCode = serial_number(1, SerNumStr)
        If ErrorCode <> 0 Then
            txtError.Text = "Device serial number write Error" & Str(ErrorCode)
            txtError.Visible = True
            Console.Beep()
            Exit Sub
        End If
        txtResults.Text = txtResults.Text & NewLine & "Serial number " & SerNumStr & " sucessfully written to UUT"
        txtResults.Refresh()
        Call Tdelay(1)

        ErrorCode = mac_address(1, macaddr)
        If ErrorCode <> 0 Then
            txtError.Text = "Device mac number write Error" & Str(ErrorCode)
            txtError.Visible = True
            Console.Beep()
            Exit Sub
        End If
        txtResults.Text = txtResults.Text & NewLine & "Mac Address " & macaddr & " sucessfully written to UUT"
        txtResults.Refresh()
        Call Tdelay(1)

        'Reads back the ID String
        Instring = BlankReply
        ErrorCode = idnReply(Instring)
        If ErrorCode <> 0 Then
            txtError.Text = "Read ID string error" & Str(ErrorCode)
            txtError.Visible = True
            Console.Beep()
            Exit Sub
        End If
        ' Cut at the first null so that NewIDN compares exactly with the trimmed read-back after
        ' the second reboot.
        quote1 = InStr(Instring, Chr(0))
        If quote1 > 0 Then
            Instring = Strings.Left(Instring, quote1 - 1)
        End If
        txtSvrResp.Text = Instring
        NewIDN = Instring
        ConfigChangedFlag = 1
        txtSvrResp.Refresh()
        RevisionChangedFlag = 1
        Call Tdelay(2)
        UpdateState = 3
    End Sub
    ''' <summary>
    ''' Reconnects to the address in combSrvrs.Text. Positive handles are destroyed and set to 0,
    ''' with half-second waits around disconnectEth488. The address must equal the fixed one. On
    ''' success budlink becomes 1; on any failure the reason is shown but no status is returned, so
    ''' cmdLdFlash_Click tests budlink to detect success.
    ''' </summary>
    Sub Relink()

        Dim ipaddr As String

        'destroys existing links, disconnects the server and  then reconnects and relinks
        'using original IP address.

        txtError.Visible = False
        txtSvrResp.Text = ""
        If udlink > 0 Then
            destroy_link(udlink)
            udlink = 0
        End If
        If budlink > 0 Then
            destroy_link(budlink)
            budlink = 0
        End If
        Call Tdelay(0.5)
        Call disconnectEth488(0)
        Call Tdelay(0.5)
        'disconnectEth488 disconnects the obsolete link to the server

        'using a VXI-11 server
        ipaddr = combSrvrs.Text
        If ipaddr = "" Then
            txtError.Text = "No server IP in combSrvrs.text"
            txtError.Visible = True
            Console.Beep()
        Else
            ' Shows the message box and returns with no link made.
            If ipaddr <> "169.254.48.65" Then
                'The interface's IP address has a problem
                MsgBox("Server IP does not match 169.254.48.65.  Check UUT or setup for multiple devices.  Exiting update", , "Wrong IP address")
                Console.Beep()
            Else
                ipaddr = ipaddr & Chr(0)
                'initconfig requires a null terminated ipaddr
                ErrorCode = initConfig(ipaddr)
                If ErrorCode <> 1 Then
                    txtResults.Text = ""
                    txtError.Text = "InitConfig link error" & Str(ErrorCode) & " - Retry"
                    txtError.Visible = True
                    Console.Beep()
                Else
                    ' Linknum is always 1 here, so budlink records only that initConfig succeeded.
                    Linknum = 1
                    budlink = Linknum

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Quiet version of the server search. It also hides the update labels and stores the count in
    ''' Servercnt, including -1 for an error. The error text is compiled only when the Debug
    ''' constant is defined; otherwise an error leaves the list empty with no message.
    ''' </summary>
    Sub FindSrvrs()
        Dim i, s As Short
        txtError.Visible = False
        lblLinkErr.Visible = False
        lblLinkErr.Refresh()
        lblNeedsUpdate.Visible = False
        lblCurrent.Visible = False
        txtError.Refresh()
        combSrvrs.Items.Clear()
        combSrvrs.Text = ""
        combSrvrs.Refresh()
        txtResults.Text = "FindServers: Wait while looking for VXI-11 Interfaces"
        txtResults.Refresh()
        server = BlankReply
        'Searchs for available servers and lists them

        s = findVXIserver(0, server)
        If s = -1 Then
#If Debug Then
            'Error condition to debug program
            txtError.Text = "Find Server Error" & Str(ErrorCode) & " - Retry"
            txtError.Visible = True
            Console.Beep()
#End If

        Else
            If s <> 0 Then
                For i = 1 To s

                    combSrvrs.Items.Insert(i - 1, server)

                    If i = s Then
                        If s = 1 Then
                            combSrvrs.Text = CStr(combSrvrs.Items.Item(0)) 'finds IP in server list
                        End If
                        Exit For
                    End If
                    ErrorCode = findVXIserver(i, server)
                Next i
            End If
        End If
        Servercnt = s

    End Sub

End Class
