Imports System.Management
Imports System.Text
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        Dim monitorText As Object
        Dim videoText As Object
        Dim currentUserKey As RegistryKey
        Dim settingsKey As RegistryKey
        Dim reportText As String
        Dim processorName As String
        Dim processorDetail As String
        Dim memoryText As String
        Dim memoryDisplay As String
        Dim memorySearcher As ManagementObjectSearcher
        Dim memorySize As String
        Dim memoryVendor As String
        Dim memorySpeedValue As String
        Dim memoryTotal As Integer
        Dim memoryItems As String()
        Dim diskSearcher As ManagementObjectSearcher
        Dim diskText As String
        Dim diskDisplay As String
        Dim diskSize As String
        Dim diskSerial As String
        Dim diskModel As String
        Dim diskTotal As Integer
        Dim diskTotalText As String
        Dim subKeyNames As String()
        Dim valueNames As String()
        Dim matchedName As String
        Dim driveText As String
        Dim driveDisplay As String
        Dim driveItemsText As String
        Dim monitorInfo As String
        Dim monitorSearcher As ManagementObjectSearcher
        Dim monitorIds As String
        Dim monitors As List(Of MonitorID)
        Dim monitorIdParts As String()
        Dim monitorItems As String()
        Dim monitorSerial As String
        Dim boardText As String
        Dim biosSerial As String
        Dim biosDate As String
        Dim computerName As String
        Dim systemText As String
        Dim numberLine As String, noteLine As String, nameLine As String, bootLine As String
        Dim hasTab As Boolean
        Dim tabControlsText As StringBuilder

        currentUserKey = Registry.CurrentUser
        ' CreateSubKey opens the key or creates it. The values are written before the checks
        ' below, so what was typed is kept even when the click stops there.
        settingsKey = currentUserKey.CreateSubKey(CStr(BoxInt(544)))
        settingsKey.SetValue(CStr(BoxInt(584)), Me.TextBox8.Text, RegistryValueKind.String)
        settingsKey.SetValue(CStr(BoxInt(596)), Me.TextBox9.Text, RegistryValueKind.String)
        For Each page As TabPage In Me.TabControl1.TabPages
            If page.Text = CStr(BoxInt(620)) Then
                For Each con As Control In page.Controls
                    If TypeOf con Is TextBox Then
                        settingsKey.SetValue(con.Name, con.Text, RegistryValueKind.String)
                    End If
                Next
            End If
        Next
        If Me.TextBox8.Text = "" AndAlso Not nonform Then
            MessageBox.Show(CStr(BoxInt(634)), CStr(BoxInt(654)))
            Exit Sub
        End If
        ' When DepE is set, an empty TextBox9 always stops the click. The message appears only
        ' under the same nonform test as above.
        If DepE Then
            Me.Label21.Visible = True
            If Me.TextBox9.Text = "" Then
                If Not nonform Then
                    MessageBox.Show(CStr(BoxInt(668)), CStr(BoxInt(654)))
                End If
                Exit Sub
            End If
        End If

        reportText = ""
        processorName = ""
        processorDetail = ""
        Try
            Dim processorSearcher As New ManagementObjectSearcher(CStr(BoxInt(686)))
            ' With several processors, the last one read is kept.
            For Each processor As ManagementObject In processorSearcher.Get()
                If CBool(CallByName(processor(CStr(BoxInt(584))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(768)))) Then
                    processorName = CStr(BoxInt(806))
                Else
                    processorName = CStr(processor(CStr(BoxInt(584))))
                End If
                processorDetail = CStr(processor(CStr(BoxInt(844))))
            Next
        Catch ex As Exception
            ' processorDetail keeps any value read before the failure.
            processorName = CStr(BoxInt(874))
        End Try
        Me.ComboBox1.Enabled = False
        reportText = CStr(BoxInt(882)) & processorName & CStr(BoxInt(894)) & processorDetail & CStr(BoxInt(902))

        memoryText = ""
        memoryDisplay = ""
        memorySearcher = New ManagementObjectSearcher(CStr(BoxInt(910)))
        memorySize = ""
        memoryVendor = ""
        memorySpeedValue = ""
        memoryTotal = 0
        For Each memory As ManagementObject In memorySearcher.Get()
            Dim memoryModel As String = ""
            memorySize = memory(CStr(BoxInt(982))) & CStr(BoxInt(894))
            Try
                ' The vendor tests run in order and the first match wins. A more specific test
                ' must stay above a broader one that would also match.
                If CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1030)))) OrElse CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1042)))) Then
                    memoryVendor = CStr(BoxInt(1054))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1066)))) Then
                    memoryVendor = CStr(BoxInt(1078))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1090)))) Then
                    memoryVendor = CStr(BoxInt(1098))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1112)))) OrElse CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1124)))) Then
                    memoryVendor = CStr(BoxInt(1136))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(1148)), CallType.Get, CStr(BoxInt(1172)))) Then
                    memoryVendor = CStr(BoxInt(1180))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1194)))) Then
                    memoryVendor = CStr(BoxInt(1206))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1218)))) Then
                    memoryVendor = CStr(BoxInt(1230))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1248)))) Then
                    memoryVendor = CStr(BoxInt(1260))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1272)))) OrElse CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1284)))) Then
                    memoryVendor = CStr(BoxInt(1296))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1310)))) Then
                    memoryVendor = CStr(BoxInt(1322))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1356)))) Then
                    memoryVendor = CStr(BoxInt(1368))
                ElseIf CBool(CallByName(memory(CStr(BoxInt(1002))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1398)))) Then
                    memoryVendor = CStr(BoxInt(1410))
                Else
                    memoryVendor = memory(CStr(BoxInt(1002))) & CStr(BoxInt(894))
                End If
            Catch ex As Exception
                ' Any failure reading or testing the field, such as a missing value, gives the
                ' fixed text at 1422.
                memoryVendor = CStr(BoxInt(1422))
            End Try
            Try
                memoryModel = CStr(memory(CStr(BoxInt(1434))))
            Catch ex As Exception
                memoryModel = CStr(BoxInt(1462))
            End Try
            Dim speedClass As String = ""
            memorySpeedValue = memory(CStr(BoxInt(1476))) & CStr(BoxInt(894))
            ' The ranges are: at or below the first threshold, strictly between it and the
            ' second, from the second up to the third, and the third or above. Every speed
            ' falls into exactly one class.
            If memory(CStr(BoxInt(1476))) <= BoxInt(1490) Then
                speedClass = CStr(BoxInt(1500))
            ElseIf memory(CStr(BoxInt(1476))) > BoxInt(1490) AndAlso memory(CStr(BoxInt(1476))) < BoxInt(1512) Then
                speedClass = CStr(BoxInt(1524))
            ElseIf memory(CStr(BoxInt(1476))) >= BoxInt(1512) AndAlso memory(CStr(BoxInt(1476))) < BoxInt(1536) Then
                speedClass = CStr(BoxInt(1548))
            ElseIf memory(CStr(BoxInt(1476))) >= BoxInt(1536) Then
                speedClass = CStr(BoxInt(1560))
            End If
            ' Capacity is in bytes and is converted with 1024^3. CInt rounds to the nearest
            ' integer, with ties going to even, so 8589934592 gives 8 and 4294967296 gives 4.
            ' Each module is rounded before it is added, so memoryTotal is a sum of rounded
            ' sizes.
            memoryText = memoryText & memoryModel & CStr(BoxInt(1572)) & memoryVendor & CStr(BoxInt(1572)) & speedClass & CStr(BoxInt(1572)) & memorySpeedValue & CStr(BoxInt(1578)) & CStr(CInt(CDbl(memorySize) / 1024 / 1024 / 1024)) & CStr(BoxInt(1592))
            memoryTotal = memoryTotal + CInt(CDbl(memorySize) / 1024 / 1024 / 1024)
        Next
        ' Trimming the outer pipes keeps Split from producing an empty first or last item.
        ' With no modules, memoryText is "" and Split returns one empty item, so one numbered
        ' entry with no content is still emitted.
        memoryItems = memoryText.Trim("|"c).Split("|"c)
        reportText = reportText & CStr(BoxInt(1600)) & CStr(memoryTotal) & CStr(BoxInt(1612))
        For i As Integer = 0 To memoryItems.Count - 1
            reportText = reportText & CStr(BoxInt(1620)) & CStr(i + 1) & CStr(BoxInt(1628)) & memoryItems(i) & CStr(BoxInt(1634))
            memoryDisplay = memoryDisplay & CStr(BoxInt(1620)) & CStr(i + 1) & CStr(BoxInt(1628)) & memoryItems(i) & CStr(BoxInt(1634))
        Next
        memoryDisplay = CStr(BoxInt(1600)) & CStr(memoryTotal) & CStr(BoxInt(1612)) & memoryDisplay

        diskSearcher = New ManagementObjectSearcher(CStr(BoxInt(1640)))
        diskText = ""
        diskDisplay = ""
        diskSize = "0"
        diskSerial = ""
        diskModel = ""
        diskTotal = 0
        ' Each call to diskSearcher.Get() runs the WMI query again. This loop queries once for
        ' the count and again for every property it reads, and the index d assumes every run
        ' returns the disks in the same order.
        For d As Integer = 0 To diskSearcher.Get().Count - 1
            Try
                diskSize = CStr(diskSearcher.Get()(d)(CStr(BoxInt(1702))))
            Catch ex As Exception
                diskSize = ""
            End Try
            Try
                diskSerial = CStr(diskSearcher.Get()(d)(CStr(BoxInt(1714))))
            Catch ex As Exception
                diskSerial = ""
            End Try
            Try
                diskModel = CStr(diskSearcher.Get()(d)(CStr(BoxInt(1742))))
            Catch ex As Exception
                diskModel = ""
            End Try
            ' Separators are stripped first. Only a 40-character serial without the marker at
            ' 1756 is passed to RunScript. The result replaces the serial only when it lacks
            ' the marker at 1762.
            If diskSerial <> "" Then
                diskSerial = diskSerial.Replace(CStr(BoxInt(1572)), "")
                If diskSerial.Length = 40 AndAlso Not diskSerial.Contains(CStr(BoxInt(1756))) Then
                    Dim decodedSerial As String = RunScript(diskSerial).Replace(CStr(BoxInt(1572)), "").Replace(CStr(BoxInt(424)), "")
                    If Not decodedSerial.Contains(CStr(BoxInt(1762))) Then
                        diskSerial = decodedSerial
                    End If
                End If
            End If
            ' Disks use decimal units (1000^3), unlike memory. For example, 500107862016 bytes
            ' gives 500.1, which becomes 500.
            diskText = diskText & diskSerial & CStr(BoxInt(1572)) & diskModel & CStr(BoxInt(1770)) & CStr(CInt(CDbl(diskSize) / 1000 / 1000 / 1000)) & CStr(BoxInt(1592))
            diskTotal = diskTotal + CInt(CDbl(diskSize) / 1000 / 1000 / 1000)
        Next
        diskTotalText = ""
        ' A total of 1000 or more is divided by 1000 and rounded to two decimals, so 1256
        ' gives 1.26 and 2000 gives 2.
        If diskTotal >= 1000 Then
            diskTotalText = CStr(BoxInt(1782)) & CStr(Math.Round(diskTotal / 1000, 2)) & CStr(BoxInt(1794))
        Else
            diskTotalText = CStr(BoxInt(1782)) & CStr(diskTotal) & CStr(BoxInt(1612))
        End If
        reportText = reportText & diskTotalText
        ' With no disks, the report still gets the total line, but diskDisplay stays empty and
        ' the total is not shown.
        If diskText <> "" Then
            Dim diskItems As String() = diskText.Trim("|"c).Split("|"c)
            For j As Integer = 0 To diskItems.Count - 1
                reportText = reportText & CStr(BoxInt(1802)) & CStr(j + 1) & CStr(BoxInt(1628)) & diskItems(j) & CStr(BoxInt(1634))
                diskDisplay = diskDisplay & CStr(BoxInt(1802)) & CStr(j + 1) & CStr(BoxInt(1628)) & diskItems(j) & CStr(BoxInt(1634))
            Next
            diskDisplay = diskTotalText & diskDisplay
        Else
            diskDisplay = ""
        End If

        matchedName = ""
        driveText = ""
        driveDisplay = ""
        Try
            Dim driveSearcher As New ManagementObjectSearcher(CStr(BoxInt(1810)))
            Dim driveName As String = ""
            Dim driveSize As String = ""
            For Each drive As ManagementObject In driveSearcher.Get()
                ' Drives whose field contains the text at 1902 are left out.
                If Not CBool(CallByName(drive(CStr(BoxInt(1884))), CStr(BoxInt(748)), CallType.Get, CStr(BoxInt(1902)))) Then
                    driveName = drive(CStr(BoxInt(1884))) & CStr(BoxInt(894))
                    driveSize = CStr(drive(CStr(BoxInt(1932))))
                    driveText = driveText & driveName & CStr(BoxInt(1956)) & CStr(CInt(CDbl(driveSize) / 1000 / 1000 / 1000)) & CStr(BoxInt(1592))
                End If
            Next
        Catch
        End Try
        ' If the key is missing or cannot be opened for writing, the catch keeps driveDisplay
        ' as built so far. An empty result falls back to the raw driveText list below.
        Try
            Dim storageKeyPath As String = CStr(BoxInt(1968))
            Dim storageKey As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(storageKeyPath, True)
            Dim driveEntries As String() = driveText.Trim("|"c).Split("|"c)
            For Each driveEntry As String In driveEntries
                subKeyNames = storageKey.GetSubKeyNames()
                For Each subKeyName As String In subKeyNames
                    If subKeyName <> CStr(BoxInt(2126)) Then
                        Dim subKey As RegistryKey = storageKey.OpenSubKey(subKeyName)
                        valueNames = subKey.GetValueNames()
                        If valueNames.Contains(CStr(BoxInt(2150))) Then
                            Dim friendlyName As String = ""
                            Dim valueKey As RegistryKey = storageKey.OpenSubKey(subKeyName)
                            friendlyName = valueKey.GetValue(CStr(BoxInt(2218))).ToString()
                            ' matchedName is not reset between drive entries. A later entry
                            ' that contains an earlier match's name is also rewritten, using
                            ' the size from the subkey currently open.
                            If driveEntry.Contains(friendlyName) Then
                                matchedName = friendlyName
                            End If
                            If driveEntry.Contains(matchedName) AndAlso matchedName <> "" Then
                                ' This replaces the entry's second comma-separated field with
                                ' the registry size. An entry without a comma throws here and
                                ' ends the whole loop through the catch. The size in bytes is
                                ' divided by 1024^3, so 256060514304 becomes about 238.47 and
                                ' then 238.
                                driveDisplay = driveDisplay & driveEntry.Replace(driveEntry.Split(","c)(1), CStr(BoxInt(2242)) & CStr(CInt(CDbl(valueKey.GetValue(CStr(BoxInt(2150))).ToString()) / 1024 / 1024 / 1024)) & CStr(BoxInt(2252))) & CStr(BoxInt(1634))
                            Else
                                driveDisplay = driveDisplay & driveEntry & CStr(BoxInt(1634))
                            End If
                            ' Only the first subkey that has the value at 2150 is compared for
                            ' each entry.
                            Exit For
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            matchedName = ""
        End Try
        driveItemsText = ""
        If driveDisplay <> "" Then
            Dim driveItems As String() = driveDisplay.Trim("|"c).Split("|"c)
            For k As Integer = 0 To driveItems.Count - 1
                ' Skipped entries still advance k, so the shown numbers can have gaps.
                If Not driveItems(k).Contains(CStr(BoxInt(2258))) Then
                    reportText = reportText & CStr(BoxInt(2326)) & CStr(k + 1) & CStr(BoxInt(1628)) & driveItems(k) & CStr(BoxInt(1634))
                    driveItemsText = driveItemsText & CStr(BoxInt(2326)) & CStr(k + 1) & CStr(BoxInt(1628)) & driveItems(k) & CStr(BoxInt(1634))
                End If
            Next
        Else
            Dim driveItems As String() = driveText.Trim("|"c).Split("|"c)
            For k As Integer = 0 To driveItems.Count - 1
                If Not driveItems(k).Contains(CStr(BoxInt(2258))) Then
                    reportText = reportText & CStr(BoxInt(2326)) & CStr(k + 1) & CStr(BoxInt(1628)) & driveItems(k) & CStr(BoxInt(1634))
                    driveItemsText = driveItemsText & CStr(BoxInt(2326)) & CStr(k + 1) & CStr(BoxInt(1628)) & driveItems(k) & CStr(BoxInt(1634))
                End If
            Next
        End If

        monitorInfo = ""
        monitorSearcher = New ManagementObjectSearcher(CStr(BoxInt(2334)))
        monitorIds = ""
        For Each monitorObject As ManagementObject In monitorSearcher.Get()
            monitorIds = monitorIds + (monitorObject(CStr(BoxInt(2396))) & CStr(BoxInt(2416)))
        Next
        monitorIds = CStr(BoxInt(2424)) & monitorIds
        monitors = GetDesktopMonitorsID()
        monitorIdParts = monitorIds.Split(" "c)
        ' An exception for any single monitor clears monitorInfo for all of them. The code
        ' then uses the fallback list below rather than a partial result.
        Try
            For Each monitorIds In monitorIdParts
                If monitorIds.StartsWith(CStr(BoxInt(2430))) Then
                    If Not monitorIds.Contains(CStr(BoxInt(2452))) Then
                        ' The ID must split into at least three backslash-separated parts.
                        ' idParts(1) and idParts(2) form the registry path of the EDID value.
                        Dim idParts As String() = monitorIds.Trim("\"c).Split("\"c)
                        Dim edidKeyPath As String = CStr(BoxInt(2486)) & idParts(1) & CStr(BoxInt(2424)) & idParts(2) & CStr(BoxInt(2566))
                        Dim edid As Byte() = CType(Registry.LocalMachine.OpenSubKey(edidKeyPath, True).GetValue(CStr(BoxInt(2606))), Byte())
                        If edid Is Nothing Then
                            ' A missing value becomes a one-byte array. Its hex string is too
                            ' short for the Substring at offset 16, so this case also ends in
                            ' the fallback list.
                            edid = New Byte(0) {}
                        End If
                        Dim edidHex As String = BitConverter.ToString(edid).Replace(CStr(BoxInt(2618)), "")
                        ' With each byte written as two hex characters, offset 16 and length 4
                        ' cover bytes 8 and 9. For example, 0x1234 = 4660 gives
                        ' "1001000110100", which is 13 digits, so two pad characters are
                        ' prepended below. A value with the top bit set gives 16 digits and is
                        ' not padded.
                        Dim bits As String = Convert.ToString(Convert.ToInt32(edidHex.Substring(16, 4), 16), 2)
                        If bits.Length < 15 Then
                            For z As Integer = 1 To 15 - bits.Length
                                bits = CStr(BoxInt(2624)) & bits
                            Next
                        End If
                        Dim monitorName As String = ""
                        Dim monitorSerialNo As String = ""
                        ' The list is walked from the end so that RemoveAt(m) does not shift
                        ' entries not yet visited. Removing the match keeps one detected
                        ' monitor from being paired with two registry IDs.
                        For m As Integer = monitors.Count - 1 To 0 Step -1
                            ' An idParts(1) shorter than four characters cannot be compared by
                            ' its last four. The search stops and the name and serial stay
                            ' empty.
                            If idParts(1).Length < 4 Then
                                Exit For
                            End If
                            If Strings.Right(idParts(1), 4) = GetMonitorProductCode(monitors(m)) Then
                                If GetMonitorFriendlyName(monitors(m)) = "" Then
                                    monitorName = GetMonitorInstanceName(monitors(m)).Split("\"c)(1)
                                Else
                                    monitorName = GetMonitorFriendlyName(monitors(m))
                                End If
                                monitorSerialNo = GetMonitorSerialNumber(monitors(m))
                                monitors.RemoveAt(m)
                                Exit For
                            End If
                        Next
                        ' In the EDID layout, bytes 21 and 22 hold the maximum horizontal and
                        ' vertical image size in centimetres.
                        Dim monitorSize As New SizeF(CSng(edid(21)), CSng(edid(22)))
                        Dim screenInfo As New SystemInfo()
                        Dim sizeText As String = CStr(BoxInt(2630)) & ScaleMonitorSize(monitorSize).ToString() & CStr(BoxInt(2636))
                        monitorInfo = monitorInfo & monitorName & CStr(BoxInt(1572)) & sizeText & CStr(BoxInt(1572)) & monitorSerialNo & CStr(BoxInt(1634))
                    End If
                End If
            Next
        Catch ex As Exception
            monitorInfo = ""
        End Try
        If monitorInfo = "" Then
            monitorInfo = CStr(BoxInt(2644))
        End If
        ' TextBox6 is filled by this same method near the end. After the first click, the text
        ' shown there, with some substrings removed, replaces whatever was just detected.
        If Me.TextBox6.Text <> "" Then
            monitorInfo = Me.TextBox6.Text.Replace(CStr(BoxInt(2666)), "").Replace(CStr(BoxInt(2680)), "").Replace(CStr(BoxInt(2694)), "").Replace(CStr(BoxInt(2708)), "")
        End If
        monitorItems = monitorInfo.Trim("|"c).Split("|"c)
        If monitorInfo.Contains(CStr(BoxInt(2644))) Then
            monitorText = ""
            monitorSerial = ""
            monitors = GetDesktopMonitorsID()
            For n As Integer = 0 To monitors.Count - 1
                If GetMonitorFriendlyName(monitors(n)) = "" Then
                    monitorInfo = GetMonitorInstanceName(monitors(n)).Split("\"c)(1)
                Else
                    monitorInfo = GetMonitorFriendlyName(monitors(n))
                End If
                monitorSerial = GetMonitorSerialNumber(monitors(n))
                reportText = reportText & CStr(BoxInt(2722)) & CStr(n + 1) & CStr(BoxInt(1628)) & monitorInfo & CStr(BoxInt(1572)) & monitorSerial & CStr(BoxInt(1634))
                ' monitorText is an Object, so & converts the boxed values and the Integer to
                ' strings.
                monitorText = monitorText & BoxInt(2722) & (n + 1) & BoxInt(1628) & monitorInfo & BoxInt(1572) & monitorSerial & BoxInt(1634)
            Next
        Else
            For r As Integer = 0 To monitorItems.Count - 1
                reportText = reportText & CStr(BoxInt(2722)) & CStr(r + 1) & CStr(BoxInt(1628)) & monitorItems(r) & CStr(BoxInt(1634))
                monitorText = monitorText & BoxInt(2722) & (r + 1) & BoxInt(1628) & monitorItems(r) & BoxInt(1634)
            Next
        End If

        Try
            Dim videoSearcher As New ManagementObjectSearcher(CStr(BoxInt(2732)))
            For Each video As ManagementObject In videoSearcher.Get()
                ' Only the last adapter is kept. With none, videoText stays Nothing, which &
                ' turns into an empty string.
                videoText = video(CStr(BoxInt(1002))) & CStr(BoxInt(1572)) & video(CStr(BoxInt(2794)))
            Next
        Catch
            videoText = ""
        End Try
        reportText = reportText & CStr(BoxInt(2812)) & videoText & CStr(BoxInt(1634))

        boardText = ""
        Try
            Dim boardSearcher As New ManagementObjectSearcher(CStr(BoxInt(2822)))
            For Each board As ManagementObject In boardSearcher.Get()
                ' Only the last board is kept.
                boardText = board(CStr(BoxInt(2908))) & CStr(BoxInt(1572)) & board(CStr(BoxInt(2924))) & board(CStr(BoxInt(2942))) & CStr(BoxInt(1572))
            Next
        Catch
            boardText = ""
        End Try
        reportText = reportText & CStr(BoxInt(2954)) & boardText & CStr(BoxInt(1634))

        biosSerial = ""
        biosDate = ""
        Try
            Dim biosSearcher As New ManagementObjectSearcher(CStr(BoxInt(2968)))
            For Each bios As ManagementObject In biosSearcher.Get()
                biosSerial = CStr(bios(CStr(BoxInt(1714))))
                biosDate = CStr(bios(CStr(BoxInt(3020))))
            Next
            If Not String.IsNullOrEmpty(biosDate) Then
                ' The date keeps its first eight characters, which are yyyymmdd in the WMI
                ' datetime format. With a one-character separator, the inserts fall after the
                ' year and after the month.
                biosDate = Strings.Left(biosDate, 8).Insert(4, CStr(BoxInt(2618))).Insert(7, CStr(BoxInt(2618)))
            End If
        Catch ex As Exception
            biosDate = ""
            biosSerial = ""
        End Try
        reportText = reportText & CStr(BoxInt(3108)) & biosSerial & CStr(BoxInt(1634))
        reportText = reportText & CStr(BoxInt(3120)) & biosDate & CStr(BoxInt(1634))
        ' getmac() is called twice and must return at least two '|'-separated parts. Part 1
        ' and part 0 are reported in that order.
        reportText = reportText & CStr(BoxInt(3138)) & getmac().Split("|"c)(1) & CStr(BoxInt(3154)) & getmac().Split("|"c)(0) & CStr(BoxInt(3172)) & allIP.Trim(";"c) & CStr(BoxInt(1634))

        computerName = ""
        Try
            computerName = Environment.MachineName
        Catch ex As Exception
            computerName = ""
            MsgBox(CStr(BoxInt(3184)) & ex.Message)
        End Try
        reportText = reportText & CStr(BoxInt(3198)) & computerName & CStr(BoxInt(1634))
        reportText = reportText & CStr(BoxInt(3212)) & GetUserName() & CStr(BoxInt(1634))

        systemText = ""
        Try
            Dim systemSearcher As New ManagementObjectSearcher(CStr(BoxInt(3224)))
            Dim architecture As String = ""
            ' An unset variable returns Nothing, which VB treats as equal to "".
            If Environment.GetEnvironmentVariable(CStr(BoxInt(3298))) = "" Then
                architecture = CStr(BoxInt(3336))
            Else
                architecture = CStr(BoxInt(3348))
            End If
            For Each os As ManagementObject In systemSearcher.Get()
                ' Only the last OS entry is kept. The same first-eight-characters date
                ' handling applies here, with three separators.
                systemText = CStr(BoxInt(3360)) & Strings.Left(CStr(os(CStr(BoxInt(3374)))), 8).Insert(4, CStr(BoxInt(3400))).Insert(7, CStr(BoxInt(3406))).Insert(10, CStr(BoxInt(3412))) & CStr(BoxInt(3418)) & architecture & CStr(BoxInt(3434)) & os(CStr(BoxInt(2942)))
            Next
        Catch
            systemText = ""
        End Try
        ' Only the text before the first '|' is reported and shown.
        reportText = reportText & CStr(BoxInt(3448)) & systemText.Split("|"c)(0) & CStr(BoxInt(1634))

        numberLine = ""
        noteLine = ""
        nameLine = ""
        numberLine = CStr(BoxInt(3462)) & Me.TextBox8.Text & CStr(BoxInt(1634))
        If Me.TextBox9.Text <> "" Then
            nameLine = CStr(BoxInt(3474)) & Me.TextBox9.Text & CStr(BoxInt(1634))
        End If
        If Me.TextBox14.Text <> "" Then
            noteLine = CStr(BoxInt(3484)) & Me.TextBox14.Text & CStr(BoxInt(1634))
        End If
        If Me.CheckBox1.Checked Then
            getSoftwareList()
            ' The replacements run left to right, so a later one also sees text produced by an
            ' earlier one.
            SoftwareList = SoftwareList.Replace(CStr(BoxInt(3494)), CStr(BoxInt(3506))).Replace(CStr(BoxInt(3516)), CStr(BoxInt(3526))).Replace(CStr(BoxInt(3536)), CStr(BoxInt(3546))).Replace(CStr(BoxInt(3556)), CStr(BoxInt(3564))).Replace(CStr(BoxInt(3572)), CStr(BoxInt(3580))).Replace(CStr(BoxInt(3588)), CStr(BoxInt(3596))).Replace(CStr(BoxInt(3604)), CStr(BoxInt(3612))).Replace(CStr(BoxInt(3620)), CStr(BoxInt(3628))).Replace(CStr(BoxInt(3636)), CStr(BoxInt(3646))).Replace(CStr(BoxInt(3656)), CStr(BoxInt(3664))).Replace(CStr(BoxInt(3672)), CStr(BoxInt(3686))).Replace(CStr(BoxInt(3700)), CStr(BoxInt(3710))).Replace(CStr(BoxInt(3720)), CStr(BoxInt(3728))).Replace(CStr(BoxInt(3736)), CStr(BoxInt(3744))) & CStr(BoxInt(1634))
            reportText = reportText & CStr(BoxInt(3752)) & SoftwareList & CStr(BoxInt(1634))
            Me.TextBox15.Text = SoftwareList.Replace(CStr(BoxInt(514)), CStr(BoxInt(424)))
        End If
        ' Boot time is the current time minus the milliseconds since start. A TickCount of
        ' 3600000 gives one hour ago.
        bootLine = CStr(BoxInt(3766)) & CStr(Now.AddMilliseconds(-Environment.TickCount))
        reportText = reportText & numberLine & nameLine & noteLine & bootLine

        hasTab = False
        For Each tabItem As TabPage In Me.TabControl1.TabPages
            If tabItem.Text = CStr(BoxInt(620)) Then
                hasTab = True
                Exit For
            End If
        Next
        If hasTab Then
            tabControlsText = New StringBuilder()
            ' TabPages(key) looks a page up by its Name, while the check above matched Text.
            ' The page's Name and Text must both equal this string.
            For Each item As Control In Me.TabControl1.TabPages(CStr(BoxInt(620))).Controls
                ' Labels add their text with no separator, and each TextBox adds its text plus
                ' a separator. A label's text therefore runs into the following box's value,
                ' and the order follows the Controls collection.
                If TypeOf item Is Label Then
                    tabControlsText.Append(item.Text)
                End If
                If TypeOf item Is TextBox Then
                    tabControlsText.Append(item.Text)
                End If
                If TypeOf item Is TextBox Then
                    tabControlsText.Append(CStr(BoxInt(1634)))
                End If
            Next
            Dim tabText As String = tabControlsText.ToString()
            reportText = reportText & CStr(BoxInt(1634)) & tabText
        End If

        If reportText <> "" Then
            Me.TextBox1.Text = processorName & CStr(BoxInt(1572)) & processorDetail & CStr(BoxInt(3784))
            Me.TextBox2.Text = CStr(videoText)
            Me.TextBox3.Text = memoryDisplay.Trim("|"c)
            Me.TextBox4.Text = diskDisplay.Trim("|"c)
            Me.TextBox5.Text = driveItemsText.Trim("|"c)
            Me.TextBox6.Text = CStr(CallByName(monitorText, CStr(BoxInt(3790)), CallType.Get, CStr(BoxInt(1634))))
            Me.TextBox7.Text = systemText.Split("|"c)(0)
            Me.TextBox10.Text = getmac().Split("|"c)(1)
            Me.TextBox19.Text = getmac().Split("|"c)(0)
            Me.TextBox11.Text = allIP.Trim(";"c)
            Me.TextBox17.Text = biosSerial & CStr(BoxInt(1572)) & biosDate
            Me.TextBox12.Text = computerName.Trim("|"c)
            Me.TextBox18.Text = boardText
            ' This runs after numberLine was built and after the settings were written. The
            ' computer name therefore reaches the report and the registry only on a later
            ' click.
            If nonform AndAlso Me.TextBox8.Text = "" Then
                Me.TextBox8.Text = computerName.Trim("|"c)
            End If
            clickcon()
            ' Unless IPGET is set and the status bar shows the expected text, the method
            ' returns without sending and without a message.
            If Not IPGET OrElse Me.StatusBar1.Text <> CStr(BoxInt(3802)) Then
                Exit Sub
            End If
            Try
                If nonform Then
                    reportText = reportText.Trim("|"c) & CStr(BoxInt(3816))
                End If
                If swWriter IsNot Nothing Then
                    ' Each report goes out as a single encrypted line. Flush pushes it to the
                    ' stream now rather than leaving it in the buffer.
                    swWriter.WriteLine(AesEncryptor(reportText.Trim("|"c), CStr(BoxInt(3836)), CStr(BoxInt(3848))))
                    swWriter.Flush()
                ElseIf Not nonform Then
                    MessageBox.Show(CStr(BoxInt(3860)), CStr(BoxInt(3906)))
                    Exit Sub
                Else
                    SaveLog(CStr(BoxInt(3920)))
                End If
            Catch ex As Exception
                If Not nonform Then
                    If ex.Message.Contains(CStr(BoxInt(3980))) Then
                        MessageBox.Show(CStr(BoxInt(3860)), CStr(BoxInt(3906)))
                    Else
                        MessageBox.Show(ex.Message, CStr(BoxInt(3906)))
                    End If
                Else
                    SaveLog(CStr(BoxInt(3996)) & ex.Message)
                End If
                Exit Sub
            End Try
            ' This is set only after a write that did not throw.
            tcpConnect = True
            If Not nonform Then
                MessageBox.Show(CStr(BoxInt(4014)), CStr(BoxInt(4028)))
            End If
        Else
            If Not nonform Then
                MessageBox.Show(CStr(BoxInt(4042)), CStr(BoxInt(3906)))
            End If
        End If
        Console.WriteLine(CStr(BoxInt(4088)))
    End Sub
End Class
