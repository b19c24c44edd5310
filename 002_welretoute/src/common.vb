' Holds command definitions and RF path compensation records. cOutCommandCollection keeps an array
' of cOutCommands and looks one up by name in two passes: first by case-insensitive equality, then
' with spaces removed. cRFPath_Compensation stores a per-frequency table of compensation values
' for one RF path, together with current, previous and expiry dates. Only the path, tolerance,
' table and dates lack the NonSerialized attribute; the frequency grid, validity flags, dialog
' text, tags and dependencies are rebuilt by an Initialize_ method. A fresh record uses
' Initialize_Default, while a loaded one uses Initialize_Deserialized, which rebuilds the grid and
' then merges the saved values onto it by frequency.
Imports System.IO
Imports System.Resources


#Region "CLASS: cOutParameterSet"
''' <summary>
''' Plain container of integer settings with fixed defaults; it has no behaviour of its own.
''' </summary>
Public Class cOutParameterSet
    Public Frequency As Integer = 2402
    Public PacketLength As Integer = 0
    Public Payload As Integer = 0
    Public PHY As Integer = 4
    Public StableModulationIndex As Integer = 0
End Class
#End Region

#Region "CLASS: cOutCommands"
''' <summary>
''' One command record holding its name, target hardware, protocol, command type, the command bytes
''' and expected response as hex strings, and a result string. Every field starts at the values of
''' one preset command.
''' </summary>
<Serializable()> _
Public Class cOutCommands
    Public sCommandName As String = ute.gs_CommandName_Classic_Reset
    Public eControlHardware As CONTROL_HARDWARE = CONTROL_HARDWARE.HW_SkipCommand
    Public eProtocol As PROTOCOL = PROTOCOL.HCI
    Public eCommandType As COMMAND_TYPE = COMMAND_TYPE.QUERY
    Public sCommandInHexStr As String = "0x01030C00"
    Public sCommandResponseInHex As String = "0x040E0401030CFF"
    Public sResultStringInHex As String = "0x00"

    Public IsOperationSuccess As Boolean = False

End Class
#End Region

#Region "CLASS: cOutCommandCollection"
<Serializable()> _
Public Class cOutCommandCollection
    ''' <summary>
    ''' Starts with two default entries that carry the same name, so a lookup by that name returns
    ''' the first of the two.
    ''' </summary>
    Public cmdList As cOutCommands() = {New cOutCommands(), New cOutCommands()}

    ''' <summary>
    ''' Returns the first entry in list order that matches cmdName, or Nothing when neither pass
    ''' matches. Case is ignored in both passes, so an exact match in the first pass wins even if an
    ''' earlier entry would only match in the second pass.
    ''' </summary>
    Function GetCommandByName(ByVal cmdName As String) As cOutCommands

        Dim cmd As cOutCommands

        ' 1st Pass
        ' --------------
        ' match the command name exactly to the name of the command 
        ' in the collection
        For Each cmd In Me.cmdList
            If cmd.sCommandName.ToUpper.Equals(cmdName.ToUpper) Then
                Return cmd
            End If
        Next

        ' 2nd pass
        ' --------------
        ' remove ALL spaces from both the command name and the name of commands 
        ' in the collection before comparing name
        For Each cmd In Me.cmdList
            ' Only the space character is stripped, not tabs or other whitespace. For example, a
            ' request for "hcireset" finds an entry named "HCI Reset" here, because both reduce to
            ' "HCIRESET".
            If cmd.sCommandName.Replace(" ", "").ToUpper.Equals(cmdName.Replace(" ", "").ToUpper) Then
                Return cmd
            End If
        Next

        Return Nothing

    End Function


End Class


#End Region

#Region "RFPC Data Classes"
''' <summary>
''' One RF path's compensation record. The serialized part is the path, the tolerance, the
''' per-frequency table and the three dates. All other state is derived from _RFPath by
''' Assign_Typical, Assign_Tags and Assign_Dependencies, so one of the Initialize_ methods must run
''' before the grid, dialog or lookup members are used.
''' </summary>
<Serializable()>
Public Class cRFPath_Compensation
    ''' <summary>
    ''' Selects the grid, typical value, tag text, dependencies and file names in every Assign_
    ''' method and in both file name properties.
    ''' </summary>
    Public _RFPath As RFPath
    Public _Tolerance As Double = 1.0
    ''' <summary>
    ''' After initialization this holds one entry per grid point, in ascending frequency order,
    ''' starting at _frequency_start and spaced by _frequency_step.
    ''' </summary>
    Public _RFPath_Compensation_Data() As RFPath_Compensation_Data
    ''' <summary>
    ''' Date of the latest measurement; Check_Status ages this date, and the expiry date is counted
    ''' from it.
    ''' </summary>
    Public _CurrentDate As Date
    Public _PreviousDate As Date
    Public _ExpiryDate As Date
    ''' <summary>
    ''' Thirteen weeks, which is 91 days. It is used both for _ExpiryDate and as the window in
    ''' Check_Status.
    ''' </summary>
    <NonSerialized()> Private _expirywindow_weeks As Integer = 13
    <NonSerialized()> Private _is_reference As Boolean
    <NonSerialized()> Private _status As RFPath_Compensation_Status = RFPath_Compensation_Status.EXPIRED
    <NonSerialized()> Private _error_ As RFPath_Compensation_Error = RFPath_Compensation_Error.INVALID_DATA
    <NonSerialized()> Private _progress As RFPath_Compensation_Progress = RFPath_Compensation_Progress.IDLE
    <NonSerialized()> Private _selected As Boolean = True



    ''' <summary>
    ''' Every read recomputes the status from _CurrentDate and the current clock, so the value
    ''' reflects the record's age at that moment rather than a stored state.
    ''' </summary>
    Public Property Status As RFPath_Compensation_Status
        Get
            _status = Check_Status(_CurrentDate)
            Return (_status)
        End Get
        Set(value As RFPath_Compensation_Status)
            _status = Check_Status(_CurrentDate)
        End Set
    End Property

    Public Property Error_ As RFPath_Compensation_Error
        Get
            Return (_error_)
        End Get
        Set(value As RFPath_Compensation_Error)
            _error_ = value
        End Set
    End Property

    Public Property Progress As RFPath_Compensation_Progress
        Get
            Return (_progress)
        End Get
        Set(value As RFPath_Compensation_Progress)
            _progress = value
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
        End Set
    End Property



    '***    Properties to hide what has been typical.
    <NonSerialized()> Private _frequency_start As Double = 2400.0
    ''' <summary>
    ''' Start, stop and step, together with _nfrequencies, are overwritten by Assign_Typical; the
    ''' initial values here only apply before it runs.
    ''' </summary>
    <NonSerialized()> Private _frequency_stop As Double = 2400.0
    <NonSerialized()> Private _frequency_step As Double = 1.0
    <NonSerialized()> Private _nfrequencies As Integer = 1
    <NonSerialized()> Private _dialog_instructions As String
    <NonSerialized()> Private _dialog_title As String
    <NonSerialized()> Private _dialog_picture_path As String
    ''' <summary>
    ''' Written into Current, Previous and Reference of every table entry that has no saved data.
    ''' </summary>
    <NonSerialized()> Private _typical_value As Double = -1.0
    <NonSerialized()> Private _typical_variation As Double = 5.0
    <NonSerialized()> Private _rfpath_tag As String
    ''' <summary>
    ''' The part of the tag before the opening parenthesis, trimmed; Assign_Tags sets it.
    ''' </summary>
    <NonSerialized()> Private _rfpath_nodename As String
    ''' <summary>
    ''' Nothing for paths without dependencies, so callers must test for Nothing before they read
    ''' it.
    ''' </summary>
    <NonSerialized()> Private _dependencies() As RFPath
    <NonSerialized()> Private _dependencies_string As String

    Public ReadOnly Property FileName As String
        Get
            ' Plain concatenation, so gsCalFilePath has to end with a path separator.
            Return (gsCalFilePath & FileName_NoPath)
        End Get
    End Property

    Public ReadOnly Property FileName_NoPath As String
        Get
            ' The enum's numeric value padded to at least two digits, then its name in lower case;
            ' a path whose value is 1 and whose name is OUT_CABLE gives "rfpc_01_out_cable.xml".
            Return "rfpc_" & CInt(_RFPath).ToString("00") & "_" & _RFPath.ToString.ToLower & ".xml"
        End Get
    End Property
    Public ReadOnly Property Report_FileName As String
        Get
            Return (gsCalFilePath & Report_FileName_NoPath)
        End Get
    End Property

    Public ReadOnly Property Report_FileName_NoPath As String
        Get
            ' Built from the current clock on every read, so two reads a second apart can differ.
            ' The result has the form
            ' RFPC_REPORT--yyyy_MM_dd--HH_mm_ss--NN_NAME--PROGRESS_ERROR.rtf, with progress and
            ' error in upper case.
            Return "RFPC_REPORT--" & _
                String.Format("{0:yyyy_MM_dd}--{0:HH_mm_ss}", Now) & _
                "--" & _
                CInt(_RFPath).ToString("00") & "_" & _
                _RFPath.ToString & "--" & _
                _progress.ToString.ToUpper & "_" & _
                _error_.ToString.ToUpper & _
                ".rtf"
        End Get
    End Property
    ''' <summary>
    ''' Number of grid points, which is the length of both the data table and the validity array.
    ''' </summary>
    Public ReadOnly Property Length As Integer
        Get
            Return (Me._nfrequencies)
        End Get
    End Property

    Public ReadOnly Property Start_Freq As Double
        Get
            Return (Me._frequency_start)
        End Get
    End Property

    Public ReadOnly Property Stop_Freq As Double
        Get
            Return (Me._frequency_stop)
        End Get
    End Property

    Public ReadOnly Property Step_Freq As Double
        Get
            Return (Me._frequency_step)
        End Get
    End Property

    Public ReadOnly Property Tag As String
        Get
            Return (_rfpath_tag)
        End Get
    End Property

    Public ReadOnly Property NodeName As String
        Get
            Return (_rfpath_nodename)
        End Get
    End Property

    Public ReadOnly Property Dependencies As RFPath()
        Get
            Return (_dependencies)
        End Get
    End Property

    Public ReadOnly Property Dependencies_String As String
        Get
            Return (_dependencies_string)
        End Get
    End Property

    ''' <summary>
    ''' As the default property, obj(2402.0) reports whether the last ReAssign_Data found saved data
    ''' at that frequency. The frequency has to equal a grid value exactly, because Get_IndexByFreq
    ''' uses exact comparison.
    ''' </summary>
    Default Public ReadOnly Property Get_Data_Validity(ByVal _freq As Double) As Boolean
        Get
            Return (_rfpath_compensation_data_valid(Get_IndexByFreq(_freq)))
        End Get
    End Property

    ''' <summary>
    ''' Assign_Typical sizes this array to the grid and fills it with False; only a frequency match
    ''' in ReAssign_Data sets an entry to True.
    ''' </summary>
    <NonSerialized()> Private _rfpath_compensation_data_valid As Boolean()

    ''' <summary>
    ''' Same lookup as Get_DataByFreq, exposed as a parameterized property.
    ''' </summary>
    Public ReadOnly Property Get_Data(ByVal _freq As Double) As RFPath_Compensation_Data
        Get
            Return (_RFPath_Compensation_Data(Get_IndexByFreq(_freq)))
        End Get
    End Property

    Public ReadOnly Property Instructions As String
        Get
            Return _dialog_instructions
        End Get
    End Property


    Public ReadOnly Property Title As String
        Get
            Return _dialog_title
        End Get
    End Property


    Public ReadOnly Property Picture_Path As String
        Get
            Return _dialog_picture_path
        End Get
    End Property

    ''' <summary>
    ''' Sets the frequency grid and typical value for the path, then sizes the validity array to
    ''' match. It returns False only if the size calculation or the ReDim throws.
    ''' Assign_Default_Data, ReAssign_Data and Get_IndexByFreq all rely on _nfrequencies being set
    ''' here first.
    ''' </summary>
    Private Function Assign_Typical() As Boolean
        _frequency_start = 2400.0
        _frequency_stop = 2480.0
        ' The step is 1.0 for every path; each Case below changes only the typical value, start
        ' and stop.
        _frequency_step = 1.0
        Select Case _RFPath
            Case RFPath.SG
                _typical_value = -0.2
                _frequency_start = 2400.0
                _frequency_stop = 2485.0

            Case RFPath.OUT_CABLE
                _typical_value = -0.9
                _frequency_start = 2400.0
                _frequency_stop = 2485.0

            Case RFPath.BT
                _typical_value = 0.1
                _frequency_start = 2402.0
                _frequency_stop = 2480.0

            Case RFPath.OUT_SA
                _typical_value = -4.4
                _frequency_start = 2400.0
                _frequency_stop = 2485.0

            Case RFPath.OUT_BT_A
                _typical_value = -8.0
                _frequency_start = 2400.0
                _frequency_stop = 2480.0

            Case RFPath.OUT_BT_B
                _typical_value = -2.0
                _frequency_start = 2400.0
                _frequency_stop = 2480.0
            Case RFPath.SG_OUT
                _typical_value = -16.0
                _frequency_start = 2400.0
                _frequency_stop = 2480.0

            Case RFPath.SG_LOW_DIRECT_OUT
                _typical_value = -13.0
                _frequency_start = 30.0
                _frequency_stop = 2501.0

            Case RFPath.SG_LOW_COMBINE_OUT
                _typical_value = -19.0
                _frequency_start = 2390.0
                _frequency_stop = 2501.0
            Case RFPath.SG_HIGH_DIRECT_OUT
                _typical_value = -10.0
                _frequency_start = 2390.0
                _frequency_stop = 12751.0

            Case RFPath.SG_HIGH_COMBINE_OUT
                _typical_value = -12.0
                _frequency_start = 2390.0
                _frequency_stop = 2501.0
            ' Any path not listed above gets a 2400 to 2480 grid.
            Case Else
                _typical_value = -6.0
                _frequency_start = 2400.0
                _frequency_stop = 2480.0
        End Select
        Try
            ' Count of points with both ends included. SG spans 2400 to 2485, giving 85/1+1 = 86
            ' points; the default case gives 81; SG_HIGH_DIRECT_OUT spans 2390 to 12751, giving
            ' 10362 points.
            _nfrequencies = CInt((Math.Abs(_frequency_stop - _frequency_start) / _frequency_step) + 1)
            ' All flags start False, so no frequency counts as valid until ReAssign_Data matches
            ' saved data for it.
            ReDim Me._rfpath_compensation_data_valid(Me._nfrequencies - 1)
            For i As Integer = 0 To Me._nfrequencies - 1
                Me._rfpath_compensation_data_valid(i) = False
            Next
            Return True
        Catch exc As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills a fresh table with the typical value at every grid point and sets both dates to a
    ''' fixed date far in the past. That makes Check_Status report EXPIRED until Update_Dates is
    ''' called. It needs _nfrequencies, _typical_value and the grid from Assign_Typical.
    ''' </summary>
    Private Function Assign_Default_Data() As Boolean
        ' assign default dates
        _CurrentDate = CDate("8/15/1947 12:00:00AM")
        _PreviousDate = CDate("8/15/1947 12:00:00AM")
        ' The expiry date is 91 days after that past date, so it has already passed as well.
        _ExpiryDate = DateAdd(DateInterval.Day, _expirywindow_weeks * 7, _CurrentDate)
        ' at this point, the data structure will already have the correct amount
        ' of frequency elements as the data structure will be created based on the 
        ' number of frequencies dictated by the frequency start, stop and step values.
        Try
            ' Discards any existing table and sizes it to the current grid.
            ReDim Me._RFPath_Compensation_Data(_nfrequencies - 1)
            For i As Integer = 0 To _nfrequencies - 1
                _RFPath_Compensation_Data(i).Current = _typical_value
                _RFPath_Compensation_Data(i).Previous = _typical_value
                _RFPath_Compensation_Data(i).Reference = _typical_value
                ' Index i maps to start + i × step; for BT, index 0 is 2402 and index 78 is 2480.
                _RFPath_Compensation_Data(i).Frequency = _frequency_start + (i * _frequency_step)
            Next
            Return True
        Catch exc As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Fills the tag, dialog title, picture path and connection instructions for the path. The node
    ''' name is then derived from the tag. Pictures are looked up in the "RFPC
    ''' Resources\_connections" folder under gsStartPath.
    ''' </summary>
    Private Function Assign_Tags() As Boolean
        Dim dir As String = Path.GetFullPath(gsStartPath + "\RFPC Resources\_connections\")
        Dim rfpath_index As Integer = Me._RFPath
        Select Case Me._RFPath
            Case RFPath.SG
                ' The tag has the form "NN - description (ENUMNAME)"; the node name and the title
                ' are both derived from it below.
                _rfpath_tag = rfpath_index.ToString("00") & " - Signal Generator (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections1.png"
                _dialog_instructions = "--Connect the sensor of the Power Meter [8] directly to the RF Output of the Low Frequencies Signal Generator [6]."
            Case RFPath.OUT_CABLE
                _rfpath_tag = rfpath_index.ToString("00") & " - OUT Cable (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections2.png"
                _dialog_instructions = "--Insert the OUT CABLE (A) between the sensor of the Power Meter [8] and RF Output of the Low Frequencies Signal Generator [6]."
            Case RFPath.BT
                _rfpath_tag = rfpath_index.ToString("00") & " - Bluetooth Tester (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections3.png"
                _dialog_instructions = "--Connect the OUT CABLE (A) directly to the RF Output of the Bluetooth Signalling Unit [4]." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) directly to the RF Input of the Signal Analyzer [5]."
            Case RFPath.OUT_SA
                _rfpath_tag = rfpath_index.ToString("00") & " - OUT to Signal Analyzer (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections4.png"
                _dialog_instructions = "--Connect the OUT CABLE (A) back to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the RF Output of Low Frequencies Signal Generator [6]." & vbCrLf & _
                                       "--Connect the SA CABLE (B) back to the input of the Signal Analyzer [5]." & vbCrLf & _
                                       "--Connect the other end of the SA CABLE (B) back to the SA port of the TOCT Switching Unit [2]." & vbCrLf & _
                                       "--Connect the sensor of the Power Meter [8] to the BT CABLE (C)." & vbCrLf & _
                                       "--Connect the other end of the BT CABLE (C) to the CBT port of the TOCT Switching Unit [3]."
            Case RFPath.OUT_BT_A
                _rfpath_tag = rfpath_index.ToString("00") & " - OUT to Bluetooth Tester - Path A (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections4.png"
                _dialog_instructions = "--Connect the OUT CABLE (A) back to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the RF Output of Low Frequencies Signal Generator [6]." & vbCrLf & _
                                       "--Connect the SA CABLE (B) back to the input of the Signal Analyzer [5]." & vbCrLf & _
                                       "--Connect the other end of the SA CABLE (B) back to the SA port of the TOCT Switching Unit [2]." & vbCrLf & _
                                       "--Connect the sensor of of the Power Meter [8] to the BT CABLE (C)." & vbCrLf & _
                                       "--Connect the other end of the BT CABLE (C) to the CBT port of the TOCT Switching Unit [3]."
            Case RFPath.OUT_BT_B
                _rfpath_tag = rfpath_index.ToString("00") & " - OUT to Bluetooth Tester - Path B (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections4.png"
                _dialog_instructions = "--Connect the OUT CABLE (A) back to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the RF Output of Low Frequencies Signal Generator [6]." & vbCrLf & _
                                       "--Connect the SA CABLE (B) back to the input of the Signal Analyzer [5]." & vbCrLf & _
                                       "--Connect the other end of the SA CABLE (B) back to the SA port of the TOCT Switching Unit [2]." & vbCrLf & _
                                       "--Connect the sensor of of the Power Meter [8] to the BT CABLE (C)." & vbCrLf & _
                                       "--Connect the other end of the BT CABLE (C) to the CBT port of the TOCT Switching Unit [3]."
            Case RFPath.SG_OUT
                _rfpath_tag = rfpath_index.ToString("00") & " - Signal Generator to OUT (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections5.png"
                _dialog_instructions = "--Connect the sensor of the Power Meter [8] to the OUT CABLE (A)." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the SG_L CABLE (D) to the RF Output of the Low Frequencies Signal Generator [9]." & vbCrLf & _
                                       "--Connect the SG_H CABLE (E) to the RF Output of the High Frequencies Signal Generator [10]."
            Case RFPath.SG_LOW_DIRECT_OUT
                _rfpath_tag = rfpath_index.ToString("00") & " - Low Signal Generator Direct to OUT (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections5.png"
                _dialog_instructions = "--Connect the sensor of the Power Meter [8] to the OUT CABLE (A)." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the SG_L CABLE (D) to the RF Output of the Low Frequencies Signal Generator [9]." & vbCrLf & _
                                       "--Connect the SG_H CABLE (E) to the RF Output of the High Frequencies Signal Generator [10]." & vbCrLf & _
                                       "***NOTE: NO FURTHER INTERACTIONS ARE REQUIRED AFTER THIS STEP." & vbCrLf & _
                                       "***NOTE: THIS STEP HAS A RUNNING TIME OF MORE THAN ONE HOUR!"
            Case RFPath.SG_LOW_COMBINE_OUT
                _rfpath_tag = rfpath_index.ToString("00") & " - Low Signal Generator Combined to OUT (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections5.png"
                _dialog_instructions = "--Connect the sensor of the Power Meter [8] to the OUT CABLE (A)." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the SG_L CABLE (D) to the RF Output of the Low Frequencies Signal Generator [9]." & vbCrLf & _
                                       "--Connect the SG_H CABLE (E) to the RF Output of the High Frequencies Signal Generator [10]."
            Case RFPath.SG_HIGH_DIRECT_OUT
                _rfpath_tag = rfpath_index.ToString("00") & " - High Signal Generator Direct to OUT (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections5.png"
                _dialog_instructions = "--Connect the sensor of the Power Meter [8] to the OUT CABLE (A)." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the SG_L CABLE (D) to the RF Output of the Low Frequencies Signal Generator [9]." & vbCrLf & _
                                       "--Connect the SG_H CABLE (E) to the RF Output of the High Frequencies Signal Generator [10]." & vbCrLf & _
                                       "***NOTE: THIS STEP HAS A RUNNING TIME OF MORE THAN ONE HOUR!"
            Case RFPath.SG_HIGH_COMBINE_OUT
                _rfpath_tag = rfpath_index.ToString("00") & " - High Signal Generator Combined to OUT (" & Me._RFPath.ToString & ")"
                _dialog_picture_path = dir + "connections5.png"
                _dialog_instructions = "--Connect the sensor of the Power Meter [8] to the OUT CABLE (A)." & vbCrLf & _
                                       "--Connect the other end of the OUT CABLE (A) to the OUT port of the TOCT Switching Unit [1]." & vbCrLf & _
                                       "--Connect the SG_L CABLE (D) to the RF Output of the Low Frequencies Signal Generator [9]." & vbCrLf & _
                                       "--Connect the SG_H CABLE (E) to the RF Output of the High Frequencies Signal Generator [10]."
        End Select
        ' Appended after the Select for every path, so every path's instructions end with the
        ' adapter note.
        _dialog_instructions += vbCrLf & _
                                "***NOTE: If and when necessary, please use the precision adapters provided."
        ' The title is the fixed prefix followed by the full tag, including the parenthesised enum
        ' name.
        _dialog_title = "RF Path Compensation : " & _rfpath_tag

        Dim tokens As String()
        ' Splitting at "(" and trimming the first token turns "NN - Signal Generator (SG)" into
        ' "NN - Signal Generator".
        tokens = _rfpath_tag.Split("("c)
        _rfpath_nodename = tokens(0).Trim

        Return True
    End Function

    ''' <summary>
    ''' Records which other paths each path lists as dependencies, both as an array and as text
    ''' joined with "; ". The lists chain: OUT_BT_A lists SG and BT, BT lists OUT_CABLE, and
    ''' OUT_CABLE lists SG. Paths with no dependencies get Nothing and an empty string. It always
    ''' returns True.
    ''' </summary>
    Private Function Assign_Dependencies() As Boolean

        Select Case Me._RFPath
            Case RFPath.SG
                Me._dependencies = Nothing
                Me._dependencies_string = ""
            Case RFPath.OUT_CABLE
                ReDim Me._dependencies(0)
                Me._dependencies(0) = RFPath.SG
                Me._dependencies_string = "SG"
            Case RFPath.BT
                ReDim Me._dependencies(0)
                Me._dependencies(0) = RFPath.OUT_CABLE
                Me._dependencies_string = "OUT_CABLE"
            Case RFPath.OUT_SA
                ReDim Me._dependencies(0)
                Me._dependencies(0) = RFPath.SG
                Me._dependencies_string = "SG"
            Case RFPath.OUT_BT_A
                ReDim Me._dependencies(1)
                Me._dependencies(0) = RFPath.SG
                Me._dependencies(1) = RFPath.BT
                Me._dependencies_string = "SG; BT"
            Case RFPath.OUT_BT_B
                ReDim Me._dependencies(1)
                Me._dependencies(0) = RFPath.SG
                Me._dependencies(1) = RFPath.BT
                Me._dependencies_string = "SG; BT"
            Case RFPath.SG_OUT
                Me._dependencies = Nothing
                Me._dependencies_string = ""
            Case RFPath.SG_LOW_DIRECT_OUT
                Me._dependencies = Nothing
                Me._dependencies_string = ""
            Case RFPath.SG_LOW_COMBINE_OUT
                Me._dependencies = Nothing
                Me._dependencies_string = ""
            Case RFPath.SG_HIGH_DIRECT_OUT
                Me._dependencies = Nothing
                Me._dependencies_string = ""
            Case RFPath.SG_HIGH_COMBINE_OUT
                Me._dependencies = Nothing
                Me._dependencies_string = ""
        End Select

        Return (True)
    End Function

    ' The function below would be used to look for data in the deserialized 
    ' data and then assign it to the new frequencies, i.e. reload the data.
    ' Assuming we upgrade the default frequency span and want to retain the
    ' previous values, this function would be called.
    Private Function ReAssign_Data() As Boolean

        Try
            ' The new table is sized to the grid that Assign_Typical last computed, not to the
            ' size of the loaded table.
            Dim temprfpath_compensation_data(_nfrequencies - 1) As RFPath_Compensation_Data
            Dim result_flag As Boolean = True
            For i As Integer = 0 To _nfrequencies - 1
                temprfpath_compensation_data(i).Current = _typical_value
                temprfpath_compensation_data(i).Previous = _typical_value
                temprfpath_compensation_data(i).Reference = _typical_value
                temprfpath_compensation_data(i).Frequency = _frequency_start + (i * _frequency_step)
                ' The flag is reset for each point, so only points matched in this call count as
                ' valid.
                Me._rfpath_compensation_data_valid(i) = False

                For j As Integer = 0 To _RFPath_Compensation_Data.Length - 1
                    ' Exact Double comparison; saved frequencies must fall on the same whole-step
                    ' values as the grid. Because the grid step is 1.0 on whole-number bounds,
                    ' these values are exact.
                    If temprfpath_compensation_data(i).Frequency = _RFPath_Compensation_Data(j).Frequency Then
                        temprfpath_compensation_data(i).Current = _RFPath_Compensation_Data(j).Current
                        temprfpath_compensation_data(i).Previous = _RFPath_Compensation_Data(j).Previous
                        temprfpath_compensation_data(i).Reference = _RFPath_Compensation_Data(j).Reference
                        Me._rfpath_compensation_data_valid(i) = True
                        ' if we found the required data then break out of the inner loop.
                        Exit For
                    End If
                Next

                ' The result stays True only if every grid point was matched. For example, data
                ' saved on a 2400 to 2480 grid and loaded onto a 2400 to 2485 grid leaves 2481 to
                ' 2485 at typical values, flagged invalid, and the method returns False.
                result_flag = result_flag And Me._rfpath_compensation_data_valid(i)
            Next

            ' Saved entries at frequencies outside the new grid are dropped at this point.
            Me._RFPath_Compensation_Data = temprfpath_compensation_data

            Return result_flag
        Catch exc As Exception
            Return (False)
        End Try

    End Function

    ''' <summary>
    ''' Classifies the age of _date against the 91-day window. Ages up to 83 days count as CURRENT,
    ''' 84 to 90 days as EXPIRING, and 91 days or more as EXPIRED. For example, 30 days ago gives
    ''' CURRENT, 88 days ago gives EXPIRING, and 95 days ago gives EXPIRED.
    ''' </summary>
    Private Function Check_Status(_date As Date) As RFPath_Compensation_Status
        Dim stat As RFPath_Compensation_Status = RFPath_Compensation_Status.EXPIRED
        Try
            Dim window As Long = _expirywindow_weeks * 7
            ' The difference is negative for past dates, so the checks below negate it to get the
            ' age in days. A future date gives a negative age and counts as CURRENT.
            Dim days As Long = DateDiff(DateInterval.Day, Now(), _date)

            ' The last 7 days of the window form the EXPIRING band.
            If (days * -1 < (window - 7)) Then
                stat = RFPath_Compensation_Status.CURRENT
            ElseIf (days * -1 < window) Then
                stat = RFPath_Compensation_Status.EXPIRING
            Else
                stat = RFPath_Compensation_Status.EXPIRED
            End If

        Catch e As Exception
            stat = RFPath_Compensation_Status.EXPIRED
        End Try
        Return stat
    End Function


    ''' <summary>
    ''' Builds a fresh record. Assign_Typical must run first, because Assign_Default_Data sizes the
    ''' table from _nfrequencies. VB's And does not short-circuit, so every step runs even after an
    ''' earlier one returns False, and the combined flag reports whether all of them succeeded.
    ''' </summary>
    Public Function Initialize_Default() As Boolean
        Dim result_flag As Boolean = Assign_Typical()
        result_flag = (result_flag And Assign_Default_Data())
        result_flag = (result_flag And Assign_Tags())
        result_flag = (result_flag And Assign_Dependencies())
        Return (result_flag)
    End Function

    ''' <summary>
    ''' Used after loading: it rebuilds the grid, tags and dependencies from _RFPath, then maps the
    ''' loaded table onto the rebuilt grid. A False result can simply mean that some grid points had
    ''' no saved value; those points then hold typical values.
    ''' </summary>
    Public Function Initialize_Deserialized() As Boolean
        Dim result_flag As Boolean = Assign_Typical()
        result_flag = (result_flag And Assign_Tags())
        result_flag = (result_flag And Assign_Dependencies())
        ' The expiry is recounted from the loaded current date, since it is not stored with the
        ' window.
        _ExpiryDate = DateAdd(DateInterval.Day, _expirywindow_weeks * 7, _CurrentDate)
        result_flag = (result_flag And ReAssign_Data())
        Return (result_flag)
    End Function

    ''' <summary>
    ''' Skips Assign_Typical, Assign_Tags and Assign_Dependencies. It therefore remaps the table
    ''' onto whatever grid and validity array the object already holds, and leaves the tag and
    ''' dialog fields unchanged.
    ''' </summary>
    Public Function Initialize_Legacy() As Boolean
        Dim result_flag As Boolean = True
        _ExpiryDate = DateAdd(DateInterval.Day, _expirywindow_weeks * 7, _CurrentDate)
        result_flag = (result_flag And ReAssign_Data())

        Return (result_flag)
    End Function

    ''' <summary>
    ''' Passing True sets both dates to now. Passing False moves the old current date into the
    ''' previous date and then sets the current date to now. In both cases the expiry becomes 91
    ''' days from now, which resets Check_Status to CURRENT.
    ''' </summary>
    Public Sub Update_Dates(ByVal _as_reference As Boolean)
        If (_as_reference) Then
            Me._PreviousDate = Now

            Me._CurrentDate = Now
        Else
            Me._PreviousDate = Me._CurrentDate

            Me._CurrentDate = Now
        End If

        Me._ExpiryDate = DateAdd(DateInterval.Day, _expirywindow_weeks * 7, Now)
    End Sub


    ''' <summary>
    ''' Linear scan over the first _nfrequencies entries, using exact equality. It returns the first
    ''' matching index, or -1 when no entry has that frequency.
    ''' </summary>
    Public Function Get_IndexByFreq(ByVal _freq As Double) As Integer
        Dim result As Integer = -1
        For i As Integer = 0 To _nfrequencies - 1
            If (_freq = _RFPath_Compensation_Data(i).Frequency) Then
                Return (i)
            End If
        Next

        Return (result)
    End Function

    ''' <summary>
    ''' Uses the index from Get_IndexByFreq directly, so the frequency has to be an exact grid
    ''' value.
    ''' </summary>
    Public Function Get_DataByFreq(ByVal _freq As Double) As RFPath_Compensation_Data
        Return (_RFPath_Compensation_Data(Get_IndexByFreq(_freq)))
    End Function
End Class
#End Region
