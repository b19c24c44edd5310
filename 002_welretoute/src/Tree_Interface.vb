' Keeps a shared command tree in memory and stores it as XML under the common application data
' folder. For each hardware interface, the tree holds the text to send and the reply to expect for
' each named test command. Loading reads the file. A missing file or a different VersionKey
' rebuilds the default tree and saves it, and a different interface count merges the loaded
' interfaces into a fresh default. Default contents come from per-interface string tables applied
' in CommandNameList order. Helpers convert between spaced and unspaced command names and between
' friendly interface names and CONTROL_HARDWARE members.
Imports System.Xml.Serialization
Public Module Tree_Interface

#Region " Filename "
    ''' <summary>
    ''' Folder for the default XML file. The parameterless load and save use it, and the save
    ''' creates the folder first if it does not exist.
    ''' </summary>
    Private sSerialDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\\LorroTro\\Bluetooth RF Test Solution\\"
    Private sSerialFilename As String = "OUTCommandInfoTree.xml"
#End Region

    ''' <summary>
    ''' The one tree shared by the whole module. Loading, rebuilding and merging replace it, and
    ''' both save overloads write it out as it stands.
    ''' </summary>
    Public tree As TreeItem

    ''' <summary>
    ''' A file whose stored VersionKey differs from this value is discarded by the parameterless
    ''' load, which then writes a new default tree. Raise it when the default contents must replace
    ''' existing user files.
    ''' </summary>
    Public versionKeyLatest As Integer = 1
    ''' <summary>
    ''' Order matters: every fill routine indexes its send and receive arrays in parallel with this
    ''' list. The two-wire defaults also treat indexes 0 and 4 as the reset commands. Adding,
    ''' removing or reordering a name means changing every table below to match, or the fill loops
    ''' will index past the end of a table.
    ''' </summary>
    Public CommandNameList() As String = {"Reset", "Set Event Filter", "Write Scan Enable", "Enable Test Mode", "LE Reset", _
                                              "LE Transmitter Test", "LE Receiver Test", "LE Enhanced Transmitter Test", _
                                              "LE Enhanced Receiver Test", "LE Test End"}


#Region "     Binary Serialization Methods for writing List structures to the XML file."

    ''' <summary>
    ''' Loads from the fixed default path. Exceptions from opening or deserializing are not caught
    ''' here and reach the caller.
    ''' </summary>
    Public Sub loadInterfaceTreeFromFile()
        Dim fullPathName As String = System.IO.Path.Combine(sSerialDirectory, sSerialFilename)
        ' A first run with no file falls to the Else branch, so the default tree is built and
        ' saved.
        If System.IO.File.Exists(fullPathName) Then
            'This file exists, so load the file.
            Dim serializer_Tree As New XmlSerializer(GetType(TreeItem), New System.Type() {GetType(cStep)})
            Using stream_Tree As New System.IO.FileStream(fullPathName, IO.FileMode.Open)
                tree = serializer_Tree.Deserialize(stream_Tree)
            End Using

            ' The version check comes before the interface-count check. A stale file is therefore
            ' replaced outright and never merged.
            If tree.VersionKey <> versionKeyLatest Then
                buildInterfaceTreeNew()
            ElseIf tree.interfaceList.Length <> cOUT_Command_Definition_Dialog.InterfaceNameList.Length Then
                buildInterfaceTree_UpdateMissingInterfaces()
            End If

        Else
            buildInterfaceTreeNew()
        End If
    End Sub

    ''' <summary>
    ''' Imports a tree from a path the user picks. Unlike the parameterless load, it does not
    ''' compare VersionKey. Any failure is reported in a message box instead of being thrown. If
    ''' deserializing throws, the assignment never happens and the previous tree stays in place.
    ''' </summary>
    Public Sub loadInterfaceTreeFromFile(ByVal fileLocation As String)

        Try
            If System.IO.File.Exists(fileLocation) Then
                'This file exists, so load the file.
                Dim serializer_Tree As New XmlSerializer(GetType(TreeItem), New System.Type() {GetType(cStep)})
                Using stream_Tree As New System.IO.FileStream(fileLocation, IO.FileMode.Open)
                    tree = serializer_Tree.Deserialize(stream_Tree)
                End Using
                If tree.interfaceList.Length <> cOUT_Command_Definition_Dialog.InterfaceNameList.Length Then
                    buildInterfaceTree_UpdateMissingInterfaces()
                End If
            Else
                MessageBox.Show("Unable to locate the file to be imported. Please ensure you have Read access permissions to this file.", "File Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
            End If
        Catch ex As Exception
            MessageBox.Show("Error importing the selected file. The import was aborted.", "Error Importing File", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the tree so that it has one entry per name in InterfaceNameList. It does this by
    ''' recording which interfaces the loaded tree has as a bitmask, then copying those into a
    ''' freshly generated default tree. The result stays in memory only; nothing here writes it to
    ''' disk.
    ''' </summary>
    Private Function buildInterfaceTree_UpdateMissingInterfaces() As Boolean
        Dim newTree As TreeItem = generateDefaultInterfaceTree()
        Dim currentInterfaceSelection As UInteger
        Dim allInterfacesMask As UInteger
        ' Exponent binds tighter than subtraction, so this is (2^n) - 1, with one bit set for each
        ' known interface. For example, three names give 7.
        allInterfacesMask = CUInt(2 ^ cOUT_Command_Definition_Dialog.InterfaceNameList.Length - 1)
        currentInterfaceSelection = 0

        Dim thisInterface As cInterface
        Dim listIndex As Integer
        ' Each recognised name adds its power-of-two weight. Bit k is later tested against
        ' InterfaceNameList(k), so these weights must follow that list's order. A loaded name with
        ' no Case here adds nothing and is not carried over.
        For Each thisInterface In tree.interfaceList
            Select Case thisInterface.sName
                Case "USB"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 1)

                Case "Serial - HCI"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 2)

                Case "Serial - Two-Wire"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 4)

                Case "BTCLI"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 8)

                Case "ADB"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 16)

                Case "CSR - USB"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 32)

                Case "CSR - SPI"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 64)

                Case "CSR - uEnergy"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 128)

                Case "SSH"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 256)

                Case "Manual"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 512)

                Case "Skip Command"
                    currentInterfaceSelection = CUInt(currentInterfaceSelection + 1024)
            End Select
        Next

        ' For example, with three names where the loaded tree has only the first and third, the
        ' selection is 1 + 4 = 5, not 7. The first and third are copied, and the second keeps its
        ' default.
        If currentInterfaceSelection <> allInterfacesMask Then
            'append an interface and slip command - adequate also.
            'set the missing list item interace to the default one just created (idx)
            For listIndex = 0 To cOUT_Command_Definition_Dialog.InterfaceNameList.Length - 1
                ' A set bit means the loaded tree has this interface. Its loaded object replaces
                ' the default at the slot that the new tree reports for the same name.
                If (currentInterfaceSelection And CLng(2 ^ listIndex)) <> 0 Then
                    'interface exists - carry the loaded version over to the new config.
                    newTree.interfaceList(newTree.selectTree_InterfaceIndex(cOUT_Command_Definition_Dialog.InterfaceNameList(listIndex))) = tree.selectTree_Interface(cOUT_Command_Definition_Dialog.InterfaceNameList(listIndex))
                End If
            Next

            'store the result.
            tree = newTree
            ' Reached only when some interface was missing, so the merged tree replaces the loaded
            ' one.
            Return True
        Else
            'unaccounted for option. Cannot perform write out of the script. Simply create a new config??
            MessageBox.Show("Loaded all interface list items. Tree mismatch invalid. Please contact support. Loading a default interface list.")
            ' Every bit is set even though the lengths differed, for example when the loaded tree
            ' has extra interfaces. The merge cannot explain that, so the tree is reset to
            ' defaults and saved.
            buildInterfaceTreeNew()
            ' In a Boolean function, Nothing returns False.
            Return Nothing
        End If

    End Function


    ''' <summary>
    ''' Builds the default tree, stamps it with the latest version, and saves it at once. The file
    ''' on disk is overwritten and the user's data in it is lost.
    ''' </summary>
    Public Sub buildInterfaceTreeNew()
        tree = generateDefaultInterfaceTree()
        ' generateDefaultInterfaceTree does not set the version, so this step is what keeps the
        ' next load from rebuilding again.
        tree.VersionKey = versionKeyLatest
        saveInterfaceTreeToFile()
    End Sub


    ''' <summary>
    ''' Relies on a new TreeItem already holding its interface list with named commands and at least
    ''' one step each. The filler routines only set strings on existing steps.
    ''' </summary>
    Private Function generateDefaultInterfaceTree() As TreeItem

        'Pattern once interface list, once command list per interface.
        Dim defaultTree As New TreeItem()

        Dim singleInterface As cInterface
        ' Interfaces with no Case here, such as "Manual" or "Skip Command", keep whatever values
        ' TreeItem construction gave them.
        For Each singleInterface In defaultTree.interfaceList
            Select Case singleInterface.sName
                Case "USB"
                    fillDefaultInterface_USB(singleInterface)
                Case "Serial - HCI"
                    fillDefaultInterface_RS232(singleInterface)
                Case "Serial - Two-Wire"
                    fillDefaultInterface_2Wire(singleInterface)
                Case "BTCLI"
                    fillDefaultInterface_BTCLI(singleInterface)
                Case "ADB"
                    fillDefaultInterface_ADB(singleInterface)
                Case "CSR - USB"
                    fillDefaultInterface_CSRUSB(singleInterface)
                Case "CSR - SPI"
                    fillDefaultInterface_CSRSPI(singleInterface)
                Case "CSR - uEnergy"
                    fillDefaultInterface_CSRuEnergy(singleInterface)
                Case "SSH"
                    fillDefaultInterface_SSH(singleInterface)
            End Select
        Next

        Return defaultTree
    End Function

    ''' <summary>
    ''' Sets step 0 of each command from two arrays that run parallel to CommandNameList: cmdSend(i)
    ''' and cmdRxD(i) belong to CommandNameList(i). Both arrays must be at least as long as that
    ''' list.
    ''' </summary>
    Private Sub fillDefaultInterface_USB(ByRef singleInterfaceItem As cInterface)

        Dim cmdSend() As String = {"0x030C00", _
                                "0x050C03020002", _
                                "0x1A0C0103", _
                                "0x031800", _
                                "0x030C00", _
                                "0x1E2003", _
                                "0x1D2001", _
                                "0x342004", _
                                "0x332003", _
                                "0x1F2000"}

        Dim cmdRxD() As String = {"0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00", _
                                "0x0EXXXXXXXX00"}


        ' selectInterfaceCommand is called once per property, so both assignments go to the same
        ' step of the same named command.
        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next

    End Sub

    ''' <summary>
    ''' Same layout as the USB table, but every send string has an extra leading byte and every
    ''' expected reply has one too. Each string is stored verbatim.
    ''' </summary>
    Private Sub fillDefaultInterface_RS232(ByRef singleInterfaceItem As cInterface)

        Dim cmdSend() As String = {"0x01030C00", _
                                "0x01050C03020002", _
                                "0x011A0C0103", _
                                "0x01031800", _
                                "0x01030C00", _
                                "0x011E2003", _
                                "0x011D2001", _
                                "0x01342004", _
                                "0x01332003", _
                                "0x011F2000"}

        Dim cmdRxD() As String = {"0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00", _
                                "0x040EXXXXXXXX00"}


        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next
    End Sub

    ''' <summary>
    ''' Two-wire defaults. Entries 1 to 3 are empty strings, so those commands get a step 0 with no
    ''' send or receive text. The two reset commands also get two extra steps.
    ''' </summary>
    Private Sub fillDefaultInterface_2Wire(ByRef singleInterfaceItem As cInterface)

        Dim cmdSend() As String = {"0x0000", _
                                "", _
                                "", _
                                "", _
                                "0x0000", _
                                "0x8000", _
                                "0x4000", _
                                "0x8000", _
                                "0x4000", _
                                "0xC000"}
        Dim cmdRxD() As String = {"0x0000", _
                                "", _
                                "", _
                                "", _
                                "0x0000", _
                                "0x0000", _
                                "0x0000", _
                                "0x0000", _
                                "0x0000", _
                                "0x8XXX"}
        ' Texts for the two extra steps, in order. The angle-bracket tokens are stored verbatim
        ' and are not expanded here.
        Dim cmdSendReadPg0Reg1() As String = {"0x02<PHY>", "0x03<SMI>"}
        Dim cmdReadPg0Reg1() As String = {"0x0000", "0x0000"}

        Dim cmdIdx As Integer
        Dim stepIdx As Integer

        For cmdIdx = 0 To CommandNameList.Length - 1
            stepIdx = 0
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).stepList(stepIdx), cStep).sSend = cmdSend(cmdIdx)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).stepList(stepIdx), cStep).sReceive = cmdRxD(cmdIdx)
            ' Indexes 0 and 4 are "Reset" and "LE Reset" in CommandNameList. A reorder of that
            ' list would move these extra steps onto other commands.
            If cmdIdx = 0 Or cmdIdx = 4 Then
                'Initialize PHY Reg values at existing commands.
                '"Reset" and "LE Reset" Commands.
                'Add steps to these commands in order initialize the Physical Layer for TX PER recovery.
                singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).addStep()
                singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).addStep()

                CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).stepList(1), cStep).sSend = cmdSendReadPg0Reg1(0)
                CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).stepList(1), cStep).sReceive = cmdReadPg0Reg1(0)

                CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).stepList(2), cStep).sSend = cmdSendReadPg0Reg1(1)
                CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(cmdIdx)).stepList(2), cStep).sReceive = cmdReadPg0Reg1(1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Text-command defaults. Entries with angle-bracket tokens are stored as they are. The two
    ''' enhanced-test replies are empty strings.
    ''' </summary>
    Private Sub fillDefaultInterface_BTCLI(ByRef singleInterfaceItem As cInterface)
        Dim cmdSend() As String = {"r", _
                                "sef connection_setup all auto_accept", _
                                "wse inquiry_page", _
                                "edutm", _
                                "r", _
                                "lett <F,D> <L,D> <P,D>", _
                                "lert <F,D>", _
                                "lett <F,D> <L,D> <P,D>", _
                                "lert <F,D>", _
                                "lete"}

        Dim cmdRxD() As String = {"reset success", _
                                       "set_event_filter success", _
                                       "write_scan_enable success", _
                                       "enable_device_under_test_mode success", _
                                       "reset success", _
                                       "le_transmitter_test success", _
                                       "le_receiver_test success", _
                                       "", _
                                       "", _
                                       "le_test_end success num_packets:0x<RESULT,H,4>"}

        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next

    End Sub
    ''' <summary>
    ''' Shell-command defaults. Each send holds hex opcode fields, and most expected replies share
    ''' the same prefix text.
    ''' </summary>
    Private Sub fillDefaultInterface_ADB(ByRef singleInterfaceItem As cInterface)
        Dim cmdSend() As String = _
            {"hcitool cmd 3 3", _
            "hcitool cmd 3 5 2 0 2", _
            "hcitool cmd 3 1A 3", _
            "hcitool cmd 6 3", _
            "hcitool cmd 3 3", _
            "hcitool cmd 8 1E <F,H> <L,H> <P,H>", _
            "hcitool cmd 8 1D <F,H>", _
            "hcitool cmd 8 34 <F,H> <L,H> <P,H>", _
            "hcitool cmd 8 33 <F,H>", _
            "hcitool cmd 8 1F"}

        Dim cmdRxD() As String = {"HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "00 <RESULT,H,5>"}

        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next


    End Sub
    ''' <summary>
    ''' Every entry is an empty string, so step 0 of each command is set to blank send and receive
    ''' text.
    ''' </summary>
    Private Sub fillDefaultInterface_CSRUSB(ByRef singleInterfaceItem As cInterface)
        Dim cmdSend() As String = {"", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                ""}

        Dim cmdRxD() As String = {"", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       ""}

        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next


    End Sub
    ''' <summary>
    ''' Every entry is an empty string, so step 0 of each command is set to blank send and receive
    ''' text.
    ''' </summary>
    Private Sub fillDefaultInterface_CSRSPI(ByRef singleInterfaceItem As cInterface)
        Dim cmdSend() As String = {"", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                ""}

        Dim cmdRxD() As String = {"", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       ""}

        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next


    End Sub
    ''' <summary>
    ''' Every entry is an empty string, so step 0 of each command is set to blank send and receive
    ''' text.
    ''' </summary>
    Private Sub fillDefaultInterface_CSRuEnergy(ByRef singleInterfaceItem As cInterface)
        Dim cmdSend() As String = {"", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                "", _
                                ""}

        Dim cmdRxD() As String = {"", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       "", _
                                       ""}

        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next


    End Sub

    ''' <summary>
    ''' Same strings as the ADB defaults. Editing one table does not change the other.
    ''' </summary>
    Private Sub fillDefaultInterface_SSH(ByRef singleInterfaceItem As cInterface)
        Dim cmdSend() As String = _
                        {"hcitool cmd 3 3", _
                        "hcitool cmd 3 5 2 0 2", _
                        "hcitool cmd 3 1A 3", _
                        "hcitool cmd 6 3", _
                        "hcitool cmd 3 3", _
                        "hcitool cmd 8 1E <F,H> <L,H> <P,H>", _
                        "hcitool cmd 8 1D <F,H>", _
                        "hcitool cmd 8 34 <F,H> <L,H> <P,H>", _
                        "hcitool cmd 8 33 <F,H>", _
                        "hcitool cmd 8 1F"}

        Dim cmdRxD() As String = {"HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "HCI Event:", _
                                       "00 <RESULT,H,5>"}

        For loopindex As Integer = 0 To CommandNameList.Length - 1
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sSend = cmdSend(loopindex)
            CType(singleInterfaceItem.selectInterfaceCommand(CommandNameList(loopindex)).stepList(0), cStep).sReceive = cmdRxD(loopindex)
        Next

    End Sub

    ''' <summary>
    ''' fileLocation is the full file path, not a folder. This overload does not create
    ''' missing folders and does not set VersionKey.
    ''' </summary>
    Public Sub saveInterfaceTreeToFile(ByVal fileLocation As String)

        ' The file is deleted first, so OpenOrCreate always starts from an empty file. Opening an
        ' existing longer file could otherwise leave old bytes after the new XML.
        If System.IO.File.Exists(fileLocation) Then System.IO.File.Delete(fileLocation)

        Dim serializer_Tree As New XmlSerializer(GetType(TreeItem), New System.Type() {GetType(cStep)})

        ' The stream is only closed after Serialize returns. Until then, the file stays open.
        Dim stream_Tree As New System.IO.FileStream(fileLocation, IO.FileMode.OpenOrCreate)
        serializer_Tree.Serialize(stream_Tree, tree)
        stream_Tree.Close()
    End Sub

    ''' <summary>
    ''' Writes the shared tree to the default path. Any VersionKey it already has is kept, and it is
    ''' not changed here.
    ''' </summary>
    Public Sub saveInterfaceTreeToFile()

        ' The folder is created here so that the FileStream below does not fail on a first run.
        If Not System.IO.Directory.Exists(sSerialDirectory) Then
            System.IO.Directory.CreateDirectory(sSerialDirectory)
        End If

        Dim fullPathName As String = IO.Path.Combine(sSerialDirectory, sSerialFilename)

        ' The old file is gone before the new one is written. A failure while serializing
        ' therefore leaves no saved tree at the default path.
        If System.IO.File.Exists(fullPathName) Then System.IO.File.Delete(fullPathName)

        Dim serializer_Tree As New XmlSerializer(GetType(TreeItem), New System.Type() {GetType(cStep)})

        Dim stream_Tree As New System.IO.FileStream(fullPathName, IO.FileMode.OpenOrCreate)
        serializer_Tree.Serialize(stream_Tree, tree)
        stream_Tree.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Turns an unspaced name into a spaced one. A space goes before an uppercase letter that
    ''' follows a lowercase one, and after each "L" followed by "E" in a run of capitals. For
    ''' example, "LETransmitterTest" becomes "LE Transmitter Test", while "HCIReset" stays as it is.
    ''' A null input throws at the Length check.
    ''' </summary>
    Public Function convertToReadableCommandName(ByRef inCommand As String) As String
        If inCommand.Length > 0 Then
            Dim idx As Integer
            Dim retCommand As String
            Dim lastCharacterCapitalized As Boolean

            retCommand = inCommand.Chars(0)
            ' Digits, spaces and punctuation equal their ToUpper result, so they count as
            ' capitals. For example, "Test2" gives "Test 2", and "Reset Foo" gives "Reset  Foo"
            ' with two spaces.
            lastCharacterCapitalized = inCommand.Chars(0).Equals(Char.ToUpper(inCommand.Chars(0)))

            For idx = 1 To inCommand.Length - 1

                If lastCharacterCapitalized = True Then
                    ' Inside a run of capitals, "LE" adds a trailing space wherever it appears.
                    ' For example, "TABLEX" gives "TABLE X".
                    If inCommand.Chars(idx - 1).Equals("L"c) And inCommand.Chars(idx).Equals("E"c) Then
                        retCommand = retCommand & inCommand.Chars(idx) & " "
                    Else
                        retCommand = retCommand & inCommand.Chars(idx)
                    End If

                    If inCommand.Chars(idx).Equals(Char.ToUpper(inCommand.Chars(idx))) Then
                        lastCharacterCapitalized = True
                    Else
                        lastCharacterCapitalized = False
                    End If
                Else
                    ' This branch handles the lowercase-to-uppercase change. The space is written
                    ' before the capital letter.
                    If inCommand.Chars(idx).Equals(Char.ToUpper(inCommand.Chars(idx))) Then
                        retCommand = retCommand & " " & inCommand.Chars(idx)
                        lastCharacterCapitalized = True
                    Else
                        retCommand = retCommand & inCommand.Chars(idx)
                        lastCharacterCapitalized = False
                    End If
                End If
            Next
            Return retCommand
        Else
            ' An empty string is returned unchanged.
            Return inCommand
        End If
    End Function

    ''' <summary>
    ''' Reverses convertToReadableCommandName for normal names by removing every space. For example,
    ''' "LE Transmitter Test" becomes "LETransmitterTest".
    ''' </summary>
    Public Function convertToUnreadableCommandName(ByVal inCommand As String) As String
        Return inCommand.Replace(" ", "")
    End Function

    ''' <summary>
    ''' Maps a friendly interface name to the member name of its CONTROL_HARDWARE value. The "G"
    ''' format gives the member name, such as "HW_USB". Matching is exact and case-sensitive, and
    ''' any other text throws.
    ''' </summary>
    Public Function convertHardwareInterfaceFriendlyName_to_EnumInterfaceName(ByVal interfaceName As String) As String
        Select Case interfaceName
            Case "USB"
                Return CONTROL_HARDWARE.HW_USB.ToString("G")
            Case "Serial - HCI"
                Return CONTROL_HARDWARE.HW_RS232.ToString("G")
            Case "Serial - Two-Wire"
                Return CONTROL_HARDWARE.HW_TwoWire.ToString("G")
            Case "BTCLI"
                Return CONTROL_HARDWARE.HW_BTCLI.ToString("G")
            Case "ADB"
                Return CONTROL_HARDWARE.HW_ADB.ToString("G")
            Case "CSR - USB"
                Return CONTROL_HARDWARE.HW_CSRUSB.ToString("G")
            Case "CSR - SPI"
                Return CONTROL_HARDWARE.HW_CSRSPI.ToString("G")
            Case "CSR - uEnergy"
                Return CONTROL_HARDWARE.HW_CSRuEnergy.ToString("G")
            Case "SSH"
                Return CONTROL_HARDWARE.HW_SSH.ToString("G")
            Case "USE PS"
                Return CONTROL_HARDWARE.HW_USEPS.ToString("G")
            Case "Manual"
                Return CONTROL_HARDWARE.HW_Manual.ToString("G")
            Case "Skip Command"
                Return CONTROL_HARDWARE.HW_SkipCommand.ToString("G")
            Case Else
                Throw New Exception("No handler for case: " & interfaceName)
        End Select
    End Function
    ''' <summary>
    ''' Same mapping as above, but it returns the CONTROL_HARDWARE value itself. The two Select
    ''' lists must be kept in step.
    ''' </summary>
    Public Function convertHardwareInterfaceFriendlyName_to_Enum(ByVal interfaceName As String) As CONTROL_HARDWARE
        Select Case interfaceName
            Case "USB"
                Return CONTROL_HARDWARE.HW_USB
            Case "Serial - HCI"
                Return CONTROL_HARDWARE.HW_RS232
            Case "Serial - Two-Wire"
                Return CONTROL_HARDWARE.HW_TwoWire
            Case "BTCLI"
                Return CONTROL_HARDWARE.HW_BTCLI
            Case "ADB"
                Return CONTROL_HARDWARE.HW_ADB
            Case "CSR - USB"
                Return CONTROL_HARDWARE.HW_CSRUSB
            Case "CSR - SPI"
                Return CONTROL_HARDWARE.HW_CSRSPI
            Case "CSR - uEnergy"
                Return CONTROL_HARDWARE.HW_CSRuEnergy
            Case "SSH"
                Return CONTROL_HARDWARE.HW_SSH
            Case "USE PS"
                Return CONTROL_HARDWARE.HW_USEPS
            Case "Manual"
                Return CONTROL_HARDWARE.HW_Manual
            Case "Skip Command"
                Return CONTROL_HARDWARE.HW_SkipCommand
            Case Else
                Throw New Exception("No handler for case: " & interfaceName)
        End Select
    End Function

    ''' <summary>
    ''' Accepts either a friendly name, which is returned unchanged, or a CONTROL_HARDWARE member
    ''' name, which is turned into its friendly name. This lets stored values of either form be
    ''' normalised.
    ''' </summary>
    Public Function convertEnumInterfaceName_to_HardwareInterfaceFriendlyName(ByVal interfaceName As String) As String
        Try
            Select Case interfaceName
                Case "USB", "Serial - HCI", "Serial - Two-Wire", "BTCLI", _
                     "ADB", "CSR - USB", "CSR - SPI", "CSR - uEnergy", "SSH", _
                     "Manual", "USE PS", "Skip Command"
                    'These select cases should just pass their values back to the calling routine.
                    Return interfaceName

                Case Else

                    ' Enum.Parse is case-sensitive here and throws on unknown text. It also
                    ' accepts numeric strings, so a number with no matching Case reaches Case
                    ' Else.
                    Select Case CType([Enum].Parse(GetType(CONTROL_HARDWARE), interfaceName), CONTROL_HARDWARE)
                        Case CONTROL_HARDWARE.HW_USB
                            Return "USB"
                        Case CONTROL_HARDWARE.HW_RS232
                            Return "Serial - HCI"
                        Case CONTROL_HARDWARE.HW_TwoWire
                            Return "Serial - Two-Wire"
                        Case CONTROL_HARDWARE.HW_BTCLI
                            Return "BTCLI"
                        Case CONTROL_HARDWARE.HW_ADB
                            Return "ADB"
                        Case CONTROL_HARDWARE.HW_CSRUSB
                            Return "CSR - USB"
                        Case CONTROL_HARDWARE.HW_CSRSPI
                            Return "CSR - SPI"
                        Case CONTROL_HARDWARE.HW_CSRuEnergy
                            Return "CSR - uEnergy"
                        Case CONTROL_HARDWARE.HW_SSH
                            Return "SSH"
                        Case CONTROL_HARDWARE.HW_USEPS
                            Return "USE PS"
                        Case CONTROL_HARDWARE.HW_Manual
                            Return "Manual"
                        Case CONTROL_HARDWARE.HW_SkipCommand
                            Return "Skip Command"
                        Case Else
                            Throw New Exception("No handler for case: " & interfaceName)
                    End Select
            End Select
        Catch ex As Exception
            ' Every failure, including the Case Else throw above, is wrapped into one exception.
            ' Its message holds the input and the full text of the inner exception.
            Throw New Exception("Exception parsing the incoming Control Hardware interface: " + interfaceName + vbCrLf + ex.ToString)
        End Try
    End Function
End Module
