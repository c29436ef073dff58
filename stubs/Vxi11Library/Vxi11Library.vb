' Stand-in for the VXI-11 interface library (a Windows DLL) and the 4865B unit that it reaches,
' neither of which can be had here. It simulates one unit in memory and opens no network
' connection. The unit is read from a text file: line 1 its address, line 2 its identity string
' (company, model, serial number, revision, date code, separated by ", "), line 3 its MAC
' address. The file is Unit4865B.txt beside this library, or the one that the environment
' variable VXI11_UNIT_FILE names. Without that file no unit is attached, and no server is found.
Public Module Vxi11Library

    Private unitAddress As String
    Private unitFields() As String
    Private unitMac As String
    Private openLink As Integer
    Private locked As Boolean
    Private lastCommand As String = ""

    Private Function UnitFile() As String
        UnitFile = Environment.GetEnvironmentVariable("VXI11_UNIT_FILE")
        If UnitFile = "" Then
            UnitFile = Path.Combine(Path.GetDirectoryName(GetType(Vxi11Library).Assembly.Location), "Unit4865B.txt")
        End If
    End Function

    ' Puts a reply into the caller's buffer: the text, then Chr(0) where the buffer has room,
    ' the buffer's length unchanged.
    Private Sub ReplyInto(ByRef buffer As String, ByVal text As String)
        Mid(buffer, 1) = text & Chr(0)
    End Sub

    Private Function IsOpen(ByVal link As Integer) As Boolean
        Return link <> 0 And link = openLink
    End Function

    Public Function findVXIserver(ByVal index As Integer, ByRef name As String) As Integer
        If index >= 1 Then Return -1
        If Not File.Exists(UnitFile()) Then Return 0
        name = File.ReadAllLines(UnitFile())(0)
        Return 1
    End Function

    Public Function initConfig(ByVal server As String) As Integer
        Dim lines() As String = File.ReadAllLines(UnitFile())
        If Split(server, Chr(0))(0) <> lines(0) Then Return 3
        unitAddress = lines(0)
        unitFields = Split(lines(1), ", ")
        unitMac = lines(2)
        openLink = 1
        Return 1
    End Function

    Public Function destroy_link(ByVal link As Integer) As Integer
        If Not IsOpen(link) Then Return 4
        openLink = 0
        Return 0
    End Function

    Public Function disconnectEth488(ByVal server As Integer) As Integer
        openLink = 0
        Return 0
    End Function

    Public Function idnReply(ByRef reply As String) As Integer
        If openLink = 0 Then Return 6
        ReplyInto(reply, Join(unitFields, ", "))
        Return 0
    End Function

    ' The field functions read (0) or write (1) one field of the unit.
    Public Function mac_address(ByVal write As Integer, ByRef mac As String) As Integer
        If openLink = 0 Then Return 6
        If write = 1 Then unitMac = mac Else ReplyInto(mac, unitMac)
        Return 0
    End Function

    Public Function serial_number(ByVal write As Integer, ByRef serial As String) As Integer
        Return Field(2, write, serial)
    End Function

    Public Function fw_revision(ByVal write As Integer, ByRef revision As String) As Integer
        Return Field(3, write, revision)
    End Function

    Private Function Field(ByVal index As Integer, ByVal write As Integer, ByRef value As String) As Integer
        If openLink = 0 Then Return 6
        If write = 1 Then unitFields(index) = value Else ReplyInto(value, unitFields(index))
        Return 0
    End Function

    Public Function commit_config() As Integer
        If openLink = 0 Then Return 6
        File.WriteAllLines(UnitFile(), New String() {unitAddress, Join(unitFields, ", "), unitMac})
        Return 0
    End Function

    Public Function reboot() As Integer
        If openLink = 0 Then Return 6
        openLink = 0
        locked = False
        Return 0
    End Function

    ' The images are read from the working directory.
    Public Function flash_file_internal(ByVal name As String) As Integer
        If openLink = 0 Then Return 6
        If Not File.Exists(name) Then Return 5
        File.ReadAllBytes(name)
        Return 0
    End Function

    Public Function flash_file(ByVal sector As Integer, ByVal name As String) As Integer
        Return flash_file_internal(name)
    End Function

    Public Function device_lock(ByVal link As Integer, ByVal flags As Integer, ByVal timeout As Integer) As Integer
        If Not IsOpen(link) Then Return 4
        locked = True
        Return 0
    End Function

    Public Function device_unlock(ByVal link As Integer) As Integer
        If Not IsOpen(link) Then Return 4
        locked = False
        Return 0
    End Function

    Public Function queryBusStatus(ByVal link As Integer, ByVal type As Integer, ByRef status As Integer) As Integer
        If Not IsOpen(link) Then Return 4
        status = If(locked, 1, 0)
        Return 0
    End Function

    Public Function device_write(ByVal link As Integer, ByVal flags As Integer, ByVal command As String) As Integer
        If Not IsOpen(link) Then Return 4
        lastCommand = command
        Return 0
    End Function

    Public Function device_read(ByVal link As Integer, ByVal flags As Integer, ByRef reply As String, ByVal length As Integer, ByVal timeout As Byte) As Integer
        If Not IsOpen(link) Then Return 4
        If lastCommand <> "*IDN?" & Chr(10) Then Return 15
        ReplyInto(reply, Join(unitFields, ", ") & Chr(10))
        Return 0
    End Function

End Module
