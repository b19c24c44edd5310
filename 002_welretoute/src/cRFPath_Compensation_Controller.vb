' Manages RF path compensation data, one record per path. At construction each path's XML
' calibration record is loaded into the shared array `_crfpath_compensation`. Execute then drives
' the instruments to remeasure the selected paths, checks each new value against its stored
' reference and writes the results back through Save. Several paths subtract the stored Current of
' SG or OUT_CABLE at the same frequency, so their values depend on those earlier measurements. Two
' instance flags, aborted and errored, carry stop and deviation decisions across the points and
' paths of one run, and legacy migration and reference copying refill the same array from other
' files.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection

Public Class cRFPath_Compensation_Controller
    ''' <summary>
    ''' Progress and log text for the caller. The Boolean is True for instrument initialization,
    ''' instrument errors and load warnings. It is False for the start and end banners, forwarded
    ''' command-done text and legacy-migration notices, so a listener can decide which lines also go
    ''' to the report.
    ''' </summary>
    Public Event RFPath_Compensation_Execution_Message(ByVal _message As String, ByVal _to_report_also As Boolean)
    ''' <summary>
    ''' Raised by Execute with the array index of a selected path. Initiated comes just after its
    ''' Progress is set to RUNNING, before its setup dialog. Completed comes after its measurement
    ''' and any Save. A path abandoned through its setup dialog raises Initiated but never
    ''' Completed.
    ''' </summary>
    Public Event RFPath_Compensation_Path_Initiated(ByVal _index As Integer)
    Public Event RFPath_Compensation_Path_Completed(ByVal _index As Integer)
    ''' <summary>
    ''' Raised once per measured point by every Execute_* sweep, after Current (and Reference in
    ''' reference mode) is updated. Validity is passed as True in each raise here. Progress is 100 *
    ''' i / (point count - 1), so with 11 points index 4 reports 40 and the last index reports 100.
    ''' </summary>
    Public Event New_RFPath_Compensation_Data(ByVal _data As RFPath_Compensation_Data, ByVal _tolerance As Double, ByVal _validity As Boolean, ByVal _progress As Integer)

    ''' <summary>
    ''' Assigned from guActiveInstrumentConfiguration at the start of Initialize_Instruments and
    ''' dereferenced by LoadInstrument, so it must be set before LoadInstrument is called from
    ''' outside.
    ''' </summary>
    Private m_instrumentConfiguration As cInstrumentConfiguration
    ''' <summary>
    ''' Instrument handles filled by LoadInstrument through its ByRef argument. Handlers are
    ''' attached with AddHandler in Initialize_Instruments, and each Execute_* method detaches
    ''' CommandDone for its sweep and reattaches it afterwards. m_SG_HIGH can remain Nothing, since
    ''' a failed load of it is only a warning; the two SG_HIGH paths and Close_Instruments test for
    ''' that.
    ''' </summary>
    Private WithEvents m_BT As IBluetoothTester
    Private WithEvents m_SA As ISignalAnalyzer
    Private WithEvents m_SU As ISwitchUnit
    Private WithEvents m_SG_LOW As ISignalGenerator
    Private WithEvents m_SG_HIGH As ISignalGenerator
    Private WithEvents m_PM As IPowerMeter
    Private m_reffreqMode As RefFreqMode

    ''' <summary>
    ''' Eleven entries, indices 0 to 10, one per RFPath value.
    ''' </summary>
    Private _crfpath_compensation(10) As cRFPath_Compensation

    ''' <summary>
    ''' Recommended selection per path, indexed like _crfpath_compensation. It is filled once by
    ''' Assign_Recommended_Selections at construction and read through RFPath_Recommended_Selection,
    ''' and nothing in this class recomputes it afterwards.
    ''' </summary>
    Private _rfpath_compensation_reco_sel(10) As Boolean
    ''' <summary>
    ''' Run-wide stop flag. It is set by instrument errors, failed instrument initialization, an
    ''' InvalidCastException while loading, Cancel in the setup or deviation dialog, and No in the
    ''' SG_OUT continuation prompt. Sweeps test it before each point and Execute before each path.
    ''' In this class only the public property setter clears it, so it must be reset before another
    ''' Execute on the same instance can run any path.
    ''' </summary>
    Private _rfpath_compensation_aborted As Boolean = False
    ''' <summary>
    ''' Set only when the user chooses Ignore in the deviation dialog. While it is set, the
    ''' deviation check no longer prompts and no sweep marks its path COMPLETED. It also selects the
    ''' out-of-limit summary at the end of Execute.
    ''' </summary>
    Private _rfpath_compensation_errored As Boolean = False

    ''' <summary>
    ''' Replaces the array entry at _index with the object deserialized from _filename and returns
    ''' its Initialize_Deserialized result. If opening, parsing or initializing throws, the entry
    ''' becomes a fresh default object for the same RFPath and the Initialize_Default result is
    ''' returned instead, so the slot holds an object whenever this returns. The index is turned
    ''' into an RFPath by implicit conversion.
    ''' </summary>
    Private Function Read_XML(ByVal _filename As String, ByVal _index As Integer) As Boolean
        Dim _rfpath As RFPath = _index
        Read_XML = False
        Try
            Dim serializer As New XmlSerializer(GetType(cRFPath_Compensation))
            Using myFileStream As New StreamReader(_filename)
                _crfpath_compensation(_index) = serializer.Deserialize(myFileStream)
                Read_XML = _crfpath_compensation(_index).Initialize_Deserialized()
            End Using
            Return Read_XML
        Catch ex As Exception
            _crfpath_compensation(_index) = New cRFPath_Compensation
            _crfpath_compensation(_index)._RFPath = _rfpath
            Read_XML = _crfpath_compensation(_index).Initialize_Default()
            Return Read_XML
        End Try
    End Function
    ''' <summary>
    ''' Copies the Reference values from one path's ref_rfpc_NN_name.xml file into the loaded entry,
    ''' matching points by frequency, then saves the entry. A missing file or any exception shows a
    ''' message box and returns False. If Initialize_Deserialized fails on the reference object,
    ''' that False is returned without copying or saving.
    ''' </summary>
    Private Function Read_Reference(ByVal _index As Integer) As Boolean
        Dim _rfpath As RFPath = _index
        Read_Reference = False
        Dim _filename As String = gsCalFilePath & "ref_rfpc_" & _index.ToString("00") & "_" & _rfpath.ToString.ToLower & ".xml"
        Try
            If File.Exists(_filename) Then
                Dim serializer As New XmlSerializer(GetType(cRFPath_Compensation))
                Dim _crfpath_compensation_reference As cRFPath_Compensation
                Using myFileStream As New StreamReader(_filename)
                    _crfpath_compensation_reference = serializer.Deserialize(myFileStream)
                End Using
                Read_Reference = _crfpath_compensation_reference.Initialize_Deserialized()

                If Read_Reference Then
                    Dim i As Integer, _freq_tmp As Double, _index_tmp As Integer
                    ' The loop runs over the live entry's point count and reads point i of the
                    ' reference object, so the reference file needs at least as many points. Each
                    ' reference frequency is located in the live entry through Get_IndexByFreq, so
                    ' a file that lists its points in another order still updates the matching
                    ' points.
                    For i = 0 To _crfpath_compensation(_index).Length - 1
                        _freq_tmp = _crfpath_compensation_reference._RFPath_Compensation_Data(i).Frequency
                        _index_tmp = _crfpath_compensation(_index).Get_IndexByFreq(_freq_tmp)
                        _crfpath_compensation(_index)._RFPath_Compensation_Data(_index_tmp).Reference = _crfpath_compensation_reference._RFPath_Compensation_Data(i).Reference
                    Next
                    ' Save writes only when the entry's Progress is COMPLETED or DEVIATION_LIMIT.
                    ' Otherwise it sets WRITE_ERROR and this returns False, even though the
                    ' references were already copied in memory.
                    Read_Reference = Save(_rfpath, False)
                End If

                Return Read_Reference
            Else
                MsgBox("Error Copying Reference Files!")
                Return Read_Reference
            End If
        Catch ex As Exception
            MsgBox("Error Copying Reference Files!")
            Return Read_Reference
        End Try
    End Function
    ''' <summary>
    ''' Serializes the entry at _index to its rfpc file, overwriting any existing one. Exceptions
    ''' are not caught here: Save turns them into WRITE_ERROR, while Copy_LegacyRFC lets them reach
    ''' its caller. Initialize_RFPath and Migrate_FromLegacy build the same file name, so all three
    ''' must stay in step.
    ''' </summary>
    Private Function Write_XML(ByVal _index As Integer) As Boolean
        Dim _rfpath As RFPath = _index
        ' The index is padded to two digits and the enum name lower-cased; a path at index 4 named
        ' OUT_BT_A would give rfpc_04_out_bt_a.xml, appended directly to gsCalFilePath.
        Dim _filename As String = gsCalFilePath & "rfpc_" & _index.ToString("00") & "_" & _rfpath.ToString.ToLower & ".xml"
        Dim serializer As New XmlSerializer(_crfpath_compensation(_index).GetType())
        Using writer As New StreamWriter(_filename)
            serializer.Serialize(writer, _crfpath_compensation(_index))
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Loads one path at construction from its live file. When the file is absent, a default entry
    ''' for the same RFPath is created and flagged CAL_FILE_MISSING, and the function returns False.
    ''' </summary>
    Private Function Initialize_RFPath(ByVal _index As Integer) As Boolean
        Dim _rfpath As RFPath = _index
        Dim _filename As String = gsCalFilePath & "rfpc_" & _index.ToString("00") & "_" & _rfpath.ToString.ToLower & ".xml"
        Initialize_RFPath = False

        If (File.Exists(_filename)) Then
            Initialize_RFPath = Read_XML(_filename, _index)
            ' An INVALID_DATA read from the file survives even a successful load, and a failed
            ' Read_XML also gives INVALID_DATA. Only a True load of an object not already
            ' INVALID_DATA is reset to OKAY, which replaces any other stored error such as
            ' WRITE_ERROR.
            If (Initialize_RFPath And _crfpath_compensation(_index).Error_ <> RFPath_Compensation_Error.INVALID_DATA) Then
                _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.OKAY
            Else
                _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.INVALID_DATA
            End If
        Else
            _crfpath_compensation(_index) = New cRFPath_Compensation()
            _crfpath_compensation(_index)._RFPath = _rfpath
            _crfpath_compensation(_index).Initialize_Default()
            _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.CAL_FILE_MISSING
            Initialize_RFPath = False
        End If
        ' A path is preselected for Execute unless its Status is CURRENT, so missing, expiring and
        ' expired data are all selected by default.
        If _crfpath_compensation(_index).Status = RFPath_Compensation_Status.CURRENT And _crfpath_compensation(_index).Status = RFPath_Compensation_Status.CURRENT Then
            _crfpath_compensation(_index).Selected = False
        Else
            _crfpath_compensation(_index).Selected = True
        End If

    End Function
    ''' <summary>
    ''' Works like Initialize_RFPath, but reads from the Filled Data File subfolder with a _FAKE_
    ''' infix, for example rfpc_04_FAKE_out_bt_a.xml. The error comes only from the Read_XML result,
    ''' so an INVALID_DATA stored in the file is replaced by OKAY when the load succeeds.
    ''' </summary>
    Private Function Initialize_RFPath_FakeData(ByVal _index As Integer) As Boolean
        Dim _rfpath As RFPath = _index
        Dim _filename As String = gsCalFilePath & "\Filled Data File\rfpc_" & _index.ToString("00") & "_FAKE_" & _rfpath.ToString.ToLower & ".xml"
        Initialize_RFPath_FakeData = False

        If (File.Exists(_filename)) Then
            Initialize_RFPath_FakeData = Read_XML(_filename, _index)
            If (Initialize_RFPath_FakeData) Then
                _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.OKAY
            Else
                _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.INVALID_DATA
            End If
        Else
            _crfpath_compensation(_index) = New cRFPath_Compensation()
            _crfpath_compensation(_index)._RFPath = _rfpath
            _crfpath_compensation(_index).Initialize_Default()
            _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.CAL_FILE_MISSING
            Initialize_RFPath_FakeData = False
        End If
        If _crfpath_compensation(_index).Status = RFPath_Compensation_Status.CURRENT And _crfpath_compensation(_index).Status = RFPath_Compensation_Status.CURRENT Then
            _crfpath_compensation(_index).Selected = False
        Else
            _crfpath_compensation(_index).Selected = True
        End If

    End Function
    ''' <summary>
    ''' Persists one path after a measurement, choosing the outcome by Progress. COMPLETED stamps
    ''' the dates, sets OKAY and writes. DEVIATION_LIMIT stamps the dates but sets INVALID_DATA
    ''' before writing, so the object written carries that error. Any other Progress, such as
    ''' RUNNING or ABORTED, writes nothing, sets WRITE_ERROR and returns False. A write exception
    ''' also ends as WRITE_ERROR, and _as_reference is only passed on to Update_Dates.
    ''' </summary>
    Private Function Save(ByVal _rfpath As RFPath, ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = _rfpath
        If (_crfpath_compensation(_index).Progress = RFPath_Compensation_Progress.COMPLETED) Then
            _crfpath_compensation(_index).Update_Dates(_as_reference)
            _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.OKAY
            Try
                Return Write_XML(_index)
            Catch ex As Exception
                _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.WRITE_ERROR
                Return False
            End Try
        ElseIf (_crfpath_compensation(_index).Progress = RFPath_Compensation_Progress.DEVIATION_LIMIT) Then
            _crfpath_compensation(_index).Update_Dates(_as_reference)
            _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.INVALID_DATA
            Try
                Return Write_XML(_index)
            Catch ex As Exception
                _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.WRITE_ERROR
                Return False
            End Try
        Else
            _crfpath_compensation(_index).Error_ = RFPath_Compensation_Error.WRITE_ERROR
            Return False
        End If
    End Function
    ''' <summary>
    ''' Decides whether Execute shows the connection dialog for a path. OUT_BT_A and OUT_BT_B skip
    ''' it when OUT_SA is selected. SG_LOW_COMBINE_OUT, SG_HIGH_DIRECT_OUT and SG_HIGH_COMBINE_OUT
    ''' skip it when SG_LOW_DIRECT_OUT is selected. Every other path gets the dialog. Only the
    ''' Selected flag is tested, not whether that other path actually ran.
    ''' </summary>
    Private Function Get_Dialog(ByVal _rfpath As RFPath) As Boolean
        Get_Dialog = True
        If (_rfpath = RFPath.OUT_BT_A Or _rfpath = RFPath.OUT_BT_B) Then
            If (_crfpath_compensation(RFPath.OUT_SA).Selected = True) Then
                Get_Dialog = False
            End If
        End If
        If (_rfpath = RFPath.SG_LOW_COMBINE_OUT Or _rfpath = RFPath.SG_HIGH_DIRECT_OUT Or _rfpath = RFPath.SG_HIGH_COMBINE_OUT) Then
            If (_crfpath_compensation(RFPath.SG_LOW_DIRECT_OUT).Selected = True) Then
                Get_Dialog = False
            End If
        End If
    End Function
    ''' <summary>
    ''' A path is recommended when it is selected itself or when any path in its Dependencies list
    ''' is selected; a path whose Dependencies is Nothing just copies Selected. Only Selected flags
    ''' are read, so enum order does not matter and chains are not followed. For example, if C
    ''' depends on B and B on A, selecting only A recommends B but not C.
    ''' </summary>
    Private Function Assign_Recommended_Selections() As Boolean
        Assign_Recommended_Selections = False

        Dim _index, _index_dep As Integer
        Dim _rfpath, _rfpath_dep() As RFPath
        Dim _selected As Boolean
        For Each _rfpath In [Enum].GetValues(GetType(RFPath))
            _index = _rfpath
            _selected = _crfpath_compensation(_index).Selected
            _rfpath_dep = _crfpath_compensation(_index).Dependencies
            If Not (_rfpath_dep Is Nothing) Then
                If Not _selected Then
                    For Each _rfpath_d In _rfpath_dep
                        _index_dep = _rfpath_d
                        If _crfpath_compensation(_index_dep).Selected Then
                            _selected = True
                            Exit For
                        End If
                    Next
                End If
            End If
            _rfpath_compensation_reco_sel(_index) = _selected
        Next


    End Function
    ''' <summary>
    ''' Imports one legacy compensation file from gsCalFilePath into the in-memory entries and
    ''' writes an rfpc file for every path the file names. It then moves the legacy file and its
    ''' ref_ companion into _archived. A missing file only raises a message. Parse, load and write
    ''' exceptions are not caught and reach the caller. The function returns False both when the
    ''' file is missing and after a full import; success is reported through the message event.
    ''' </summary>
    Private Function Copy_LegacyRFC(ByVal _filename_nopath As String) As Boolean
        Dim _path_new As String
        Dim _filename_old As String = gsCalFilePath & "\" & _filename_nopath
        Dim _filename_reference_old As String = gsCalFilePath & "\ref_" & _filename_nopath

        Dim ns As XNamespace = ""
        Dim ns_rfcpath = ns.GetName("RfcPath")
        Dim ns_frequency = ns.GetName("Frequency")
        Dim ns_correctionfactor = ns.GetName("CorrectionFactor")
        Dim ns_reference = ns.GetName("Reference")
        Dim ns_previouscorrectionfactor = ns.GetName("PreviousCorrectionFactor")

        Copy_LegacyRFC = False
        If Not File.Exists(_filename_old) Then
            RaiseEvent RFPath_Compensation_Execution_Message("Path Compensation legacy file: " & _filename_nopath & " not found.", False)
            Return Copy_LegacyRFC
        End If

        ' Marks, by enum value, each path that appears in at least one CompData element; only
        ' those paths get dates, status and a new file in the second loop.
        Dim _number_of_path As Integer = [Enum].GetNames(GetType(RFPath)).Length
        Dim _valid_path(_number_of_path) As Boolean
        Dim _xmlDoc As XElement
        ' DTD processing is prohibited and no resolver is set, so loading the legacy XML does not
        ' process a DTD or fetch external resources.
        Using _reader As XmlReader = XmlReader.Create(_filename_old, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing})
            _xmlDoc = XElement.Load(_reader)
        End Using
        Dim _rfpath As RFPath
        Dim _index As Integer
        Dim _currentmeas, _reference, _frequency As Double
        Dim _index_freq As Integer, _previous As Double

        For Each _compdata As XElement In _xmlDoc.Descendants("CompData")
            ' Each CompData needs RfcPath, Frequency, CorrectionFactor, Reference and
            ' PreviousCorrectionFactor children. Value on the element sequence reads the first
            ' match, [Enum].Parse needs an exact RFPath name, and Double.Parse uses the current
            ' culture. A missing child or a malformed number therefore throws out of the function.
            _rfpath = [Enum].Parse(GetType(RFPath), _compdata.Elements(ns_rfcpath).Value)
            _valid_path(_rfpath) = True
            _frequency = Double.Parse(_compdata.Elements(ns_frequency).Value)
            _currentmeas = Double.Parse(_compdata.Elements(ns_correctionfactor).Value)
            _reference = Double.Parse(_compdata.Elements(ns_reference).Value)
            _previous = Double.Parse(_compdata.Elements(ns_previouscorrectionfactor).Value)

            ' The legacy CorrectionFactor becomes Current and PreviousCorrectionFactor becomes
            ' Previous at the point with the same frequency. A frequency not found in the entry
            ' (Get_IndexByFreq gives -1) is dropped. When several legacy files are imported, later
            ' ones overwrite the same points.
            _index_freq = Me(_rfpath).Get_IndexByFreq(_frequency)
            If (_index_freq <> -1) Then
                Me(_rfpath)._RFPath_Compensation_Data(_index_freq).Current = _currentmeas
                Me(_rfpath)._RFPath_Compensation_Data(_index_freq).Reference = _reference
                Me(_rfpath)._RFPath_Compensation_Data(_index_freq).Previous = _previous
            End If
        Next

        For Each _rfpath In [Enum].GetValues(GetType(RFPath))
            _index = _rfpath
            If _valid_path(_index) Then
                ' Both dates come from the first DateOfMeasurement and PreviousDateOfMeasurement
                ' elements anywhere in the document, so every path imported from one file gets the
                ' same dates. Date.Parse uses the current culture.
                Me(_index)._CurrentDate = Date.Parse(_xmlDoc.Descendants("DateOfMeasurement").Value)
                Me(_index)._PreviousDate = Date.Parse(_xmlDoc.Descendants("PreviousDateOfMeasurement").Value)
                Me(_index).Progress = RFPath_Compensation_Progress.COMPLETED
                Me(_index).Error_ = RFPath_Compensation_Error.OKAY
                Me(_index).Initialize_Legacy()
                ' Progress and error are forced to COMPLETED and OKAY before Initialize_Legacy.
                ' The file is written through Write_XML directly rather than Save, so Update_Dates
                ' is not applied and the imported dates are kept.
                Write_XML(_index)
            End If
        Next

        _path_new = gsCalFilePath & "\_archived"
        If Not Directory.Exists(_path_new) Then Directory.CreateDirectory(_path_new)
        ' The legacy file is moved to "_archived" only if no file of that name is already there.
        ' Otherwise it stays in place. Once it is archived, its reference file follows it there
        ' in the same way.
        If Not File.Exists(_path_new & "\" & _filename_nopath) Then File.Move(_filename_old, _path_new & "\" & _filename_nopath)
        If Not File.Exists(_filename_old) AndAlso File.Exists(_filename_reference_old) AndAlso Not File.Exists(_path_new & "\" & "ref_" & _filename_nopath) Then File.Move(_filename_reference_old, _path_new & "\" & "ref_" & _filename_nopath)

        RaiseEvent RFPath_Compensation_Execution_Message("Path Compensation legacy file: " & _filename_nopath & " successfully loaded and archived.", False)
        Return False
    End Function
    ''' <summary>
    ''' Finds the configured instrument whose name matches InstrumentName and loads its DLL. It then
    ''' creates the first plugin type that cInterfaceLoader finds for the interface of
    ''' Instrumenttype. Returns False if no entry matches, if an entry without a name comes first,
    ''' or if Initialize fails.
    ''' </summary>
    Public Function LoadInstrument( _
        ByVal Instrumenttype As InstrumentType, _
        ByVal InstrumentName As InstrumentShortType, _
        ByRef TheInstrument As Object _
        ) As Boolean

        Dim myInstrument As Instrument

        Dim myInstrumentAssembly As Assembly

        With m_instrumentConfiguration

            For i As Integer = 0 To .Instruments.Length - 1


                myInstrument = .Instruments(i)

                If myInstrument.InstrumentName Is Nothing Then
                    Return False
                End If

                If myInstrument.InstrumentName.Equals(InstrumentName.ToString) Then


                    Try

                        ' load the DLL 
                        myInstrumentAssembly = System.Reflection.Assembly.LoadFrom(gsTestInstrumentPath & myInstrument.InstrumentDllFile)

                        ' look for the custom control interface
                        TheInstrument = New cInterfaceLoader().loadInterfacebyDllFileName(gsTestInstrumentPath & myInstrument.InstrumentDllFile, InstrumentInterfaces(Instrumenttype))

                        ' Configuration is called only for GPIB and TCPIP entries, each with its
                        ' own settings object; any other IO type goes to Initialize without a
                        ' Configuration call. TheInstrument is typed Object, so these calls are
                        ' late-bound and a missing member fails only at run time.
                        If myInstrument.InstrumentIOConfiguration = InstrumentIOConfigurationTypes.GPIB Then
                            TheInstrument.Configuration(myInstrument.InstrumentRFPortConfiguration, myInstrument.InstrumentIOConfiguration, myInstrument.InstrumentGPIBConfiguration)

                        ElseIf myInstrument.InstrumentIOConfiguration = InstrumentIOConfigurationTypes.TCPIP Then
                            TheInstrument.Configuration(myInstrument.InstrumentRFPortConfiguration, myInstrument.InstrumentIOConfiguration, myInstrument.InstrumentTCPIPConfiguration)

                        End If

                        ' When Initialize returns False the function returns False, but
                        ' TheInstrument stays assigned to the created object.
                        If TheInstrument.Initialize Then
                            RaiseEvent RFPath_Compensation_Execution_Message("Initialization of " & InstrumentNames(Instrumenttype) & " (" & CType(TheInstrument, IInstrumentBase).DeviceName & "): OK.", True)
                        Else
                            Return False
                        End If

                    Catch ex As InvalidCastException
                        ' Only an InvalidCastException, such as one from the cast to
                        ' IInstrumentBase above, is handled here, and it stops the whole run
                        ' through the abort flag. Other exceptions reach Initialize_Instruments,
                        ' which catches them and sets the same flag.
                        _rfpath_compensation_aborted = True
                        Return False
                    End Try

                    Return True

                End If
            Next
        End With

        Return False

    End Function
    ''' <summary>
    ''' Maps the gsRefClkSet setting text to a RefFreqMode with exact, case-sensitive matches; any
    ''' unrecognised text yields INT.
    ''' </summary>
    Public Function GetReferenceClockMode() As RefFreqMode
        GetReferenceClockMode = RefFreqMode.INT
        Select Case gsRefClkSet
            Case "All_Internal"
                GetReferenceClockMode = RefFreqMode.INT
            Case "All_External"
                GetReferenceClockMode = RefFreqMode.EXT
            Case "BT_Tester"
                GetReferenceClockMode = RefFreqMode.BT
            Case "Analyzer"
                GetReferenceClockMode = RefFreqMode.SA
            Case "Generator_Low"
                GetReferenceClockMode = RefFreqMode.SG_L
            Case "Generator_High"
                GetReferenceClockMode = RefFreqMode.SG_H
        End Select
    End Function
    ''' <summary>
    ''' Writes the global reference-source strings that the Execute_* methods pass to each
    ''' instrument's RefFrequency. With the pretest configuration only the Bluetooth tester is set:
    ''' EXT for mode EXT, INT otherwise. Any configuration file other than pretest and live leaves
    ''' all four strings unchanged.
    ''' </summary>
    Public Sub SetReferenceFrequencyMode(ByVal mode As RefFreqMode)
        If guActiveInstrumentConfiguration.InstrumentConfigurationFileName = gs_DefaultInstrumentConfigurationFile_Pretest Then
            If mode = RefFreqMode.EXT Then
                REFERENCE_FREQUENCY_MODE_BT = "EXT"
            Else
                REFERENCE_FREQUENCY_MODE_BT = "INT"
            End If
        ElseIf guActiveInstrumentConfiguration.InstrumentConfigurationFileName = gs_DefaultInstrumentConfigurationFile_Live Then
            ' With the live configuration all four default to EXT. Mode INT turns all four to INT,
            ' while BT, SA, SG_L or SG_H turns only that one to INT. For example, mode SA gives BT
            ' EXT, SA INT, SG_L EXT and SG_H EXT.
            REFERENCE_FREQUENCY_MODE_BT = "EXT"
            REFERENCE_FREQUENCY_MODE_SA = "EXT"
            REFERENCE_FREQUENCY_MODE_SG_L = "EXT"
            REFERENCE_FREQUENCY_MODE_SG_H = "EXT"
            If mode = RefFreqMode.INT Then
                REFERENCE_FREQUENCY_MODE_BT = "INT"
                REFERENCE_FREQUENCY_MODE_SA = "INT"
                REFERENCE_FREQUENCY_MODE_SG_L = "INT"
                REFERENCE_FREQUENCY_MODE_SG_H = "INT"
            ElseIf mode = RefFreqMode.BT Then
                REFERENCE_FREQUENCY_MODE_BT = "INT"
            ElseIf mode = RefFreqMode.SA Then
                REFERENCE_FREQUENCY_MODE_SA = "INT"
            ElseIf mode = RefFreqMode.SG_L Then
                REFERENCE_FREQUENCY_MODE_SG_L = "INT"
            ElseIf mode = RefFreqMode.SG_H Then
                REFERENCE_FREQUENCY_MODE_SG_H = "INT"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the instruments in a fixed order: analyzer, Bluetooth tester, low generator, high
    ''' generator, switch unit, power meter. A required instrument that fails throws; the catch
    ''' reports it, shows a blocking message and sets the abort flag, leaving the later instruments
    ''' unloaded. Execute does not test the return value and relies on that flag to skip every path.
    ''' </summary>
    Private Function Initialize_Instruments() As Boolean
        Try
            RaiseEvent RFPath_Compensation_Execution_Message("Initialization of instruments...", True)

            m_instrumentConfiguration = guActiveInstrumentConfiguration

            If Not LoadInstrument(InstrumentType.itSIGNAL_ANALYZER, InstrumentShortType.SA, m_SA) Then
                Throw New InstrumentsException("ERROR: Fail to load test instrument.(Signal Analyzer)")
            End If
            ' The analyzer gets only the error handler here. Its CommandDone handler is first
            ' attached when Execute_BT or Execute_OUT_SA finishes, because those methods remove
            ' the handler (a no-op when not attached) and then add it.
            AddHandler m_SA.ErrorOccurred, AddressOf Instrument_ErrorOccurred

            If Not LoadInstrument(InstrumentType.itBLUETOOTH_TESTER, InstrumentShortType.BT, m_BT) Then
                Throw New InstrumentsException("ERROR: Fail to load test instrument.(Bluetooth Tester)")
            End If
            AddHandler m_BT.ErrorOccurred, AddressOf Instrument_ErrorOccurred
            AddHandler m_BT.CommandDone, AddressOf Instrument_CommandDone

            If Not LoadInstrument(InstrumentType.itSIGNAL_GENERATOR, InstrumentShortType.SG_L, m_SG_LOW) Then
                Throw New InstrumentsException("ERROR: Fail to load test instrument.(Low Freq Signal Generator)")
            End If
            AddHandler m_SG_LOW.ErrorOccurred, AddressOf Instrument_ErrorOccurred
            AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone

            ' The high-frequency generator is optional: a failed load only raises a warning, and
            ' the two SG_HIGH paths test m_SG_HIGH before using it.
            If Not LoadInstrument(InstrumentType.itSIGNAL_GENERATOR, InstrumentShortType.SG_H, m_SG_HIGH) Then
                RaiseEvent RFPath_Compensation_Execution_Message("WARNING: Could not load High Frequency Signal Generator, Path Compensation for corresponding paths will not be performed!", True)
            Else
                AddHandler m_SG_HIGH.ErrorOccurred, AddressOf Instrument_ErrorOccurred
                AddHandler m_SG_HIGH.CommandDone, AddressOf Instrument_CommandDone
            End If

            If Not LoadInstrument(InstrumentType.itSWITCH_UNIT, InstrumentShortType.SU, m_SU) Then
                Throw New InstrumentsException("ERROR: Fail to load test instrument.(Switching Unit)")
            End If
            AddHandler m_SU.ErrorOccurred, AddressOf Instrument_ErrorOccurred
            AddHandler m_SU.CommandDone, AddressOf Instrument_CommandDone

            If Not LoadInstrument(InstrumentType.itPOWER_METER, InstrumentShortType.PM, m_PM) Then
                Throw New InstrumentsException("ERROR: Fail to load test instrument.(Power Meter)")
            End If
            AddHandler m_PM.ErrorOccurred, AddressOf Instrument_ErrorOccurred
            AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone


            RaiseEvent RFPath_Compensation_Execution_Message("Instrument initialization done!", True)

            Return True
        Catch ex As Exception
            RaiseEvent RFPath_Compensation_Execution_Message(ex.ToString, True)
            MsgBox("Error detected in instrument initialization!" & vbCrLf & ex.Message.ToString & vbCrLf & "Please check the instrument configurations and run again!", vbCritical + vbSystemModal, "RF Path Compensation")
            _rfpath_compensation_aborted = True
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Forwards an instrument's command-done text as a message not meant for the report. The sweeps
    ''' detach it from their instruments while measuring, so commands issued at each point are not
    ''' forwarded.
    ''' </summary>
    Public Sub Instrument_CommandDone(ByVal _message As String)
        RaiseEvent RFPath_Compensation_Execution_Message(_message, False)
    End Sub
    ''' <summary>
    ''' Any instrument error is forwarded for the report and stops the run: the running sweep ends
    ''' at its next point check, and Execute skips the remaining paths.
    ''' </summary>
    Public Sub Instrument_ErrorOccurred(ByVal _error_ As String)
        RaiseEvent RFPath_Compensation_Execution_Message(_error_, True)
        _rfpath_compensation_aborted = True
    End Sub
    ''' <summary>
    ''' Closes each instrument that was assigned; the Nothing checks cover instruments that were
    ''' never loaded, such as a missing high generator or those after a failed load.
    ''' </summary>
    Private Function Close_Instruments() As Boolean
        If (Not m_SA Is Nothing) Then m_SA.Close()
        If (Not m_SG_LOW Is Nothing) Then m_SG_LOW.Close()
        If (Not m_BT Is Nothing) Then m_BT.Close()
        If (Not m_SU Is Nothing) Then m_SU.Close()
        If (Not m_SG_HIGH Is Nothing) Then m_SG_HIGH.Close()
        If (Not m_PM Is Nothing) Then m_PM.Close()

        Return True
    End Function
    ''' <summary>
    ''' Measures the low generator's output directly on the power meter at amplitude 0 for every
    ''' point of the SG entry. These Current values are the baseline that OUT_CABLE, OUT_SA,
    ''' OUT_BT_A and OUT_BT_B subtract at the same frequency. This method and every other Execute_*
    ''' method return False in every case; the outcome is carried by Progress.
    ''' </summary>
    Private Function Execute_SG(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.SG

        m_SU.Reset()

        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False

        m_PM.Reset()

        ' Command-done messages from the generator and power meter are detached for the sweep and
        ' reattached after it. Both early exits from the loop fall through to the AddHandler
        ' lines, so the handlers come back in those cases too.
        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            Dim _delayed_time As DateTime
            Dim _first_measurement_after_reset As Boolean = True
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    'SG
                    With ._RFPath_Compensation_Data(i)
                        m_SG_LOW.Frequency = (.Frequency)
                        m_SG_LOW.Amplitude = 0
                        m_SG_LOW.RfOn = True
                        ' The first point after the reset waits about three seconds in one-second
                        ' steps before the usual 100 ms settle; later points only get the 100 ms.
                        If (_first_measurement_after_reset = True) Then
                            _delayed_time = DateTime.Now.AddSeconds(3)
                            While DateTime.Now < _delayed_time
                                System.Threading.Thread.Sleep(1000)
                            End While
                            _first_measurement_after_reset = False
                        End If
                        System.Threading.Thread.Sleep(100)
                        _measurement = m_PM.AveragePower


                        ' Previous keeps the value this point held before the run. In reference
                        ' mode Reference is overwritten with the new reading, so the deviation
                        ' check below compares equal values and never prompts.
                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    ' A False from the check means the user chose Cancel, with Progress already
                    ' set to ABORTED, and the sweep stops. Ignore returns True, so the sweep
                    ' continues with Progress at DEVIATION_LIMIT.
                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If
                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next

            ' Progress becomes COMPLETED only if the run was neither aborted nor marked errored.
            ' After an Ignore it stays DEVIATION_LIMIT for this path. On later paths of the same
            ' run it stays RUNNING, which Save treats as a write error.
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If


        End With
        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_LOW.RfOn = False


        Return False
    End Function
    ''' <summary>
    ''' Measures the cable output with the power meter and subtracts the SG path's stored Current at
    ''' the same frequency. For example, a reading of -5.40 with an SG Current of -1.10 stores
    ''' -4.30. The lookup is by frequency, so the SG entry must hold the same frequency points.
    ''' </summary>
    Private Function Execute_OUT_CABLE(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.OUT_CABLE

        m_SU.Reset()

        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            Dim _current_meas As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    'OUT_CABLE
                    With ._RFPath_Compensation_Data(i)
                        m_SG_LOW.Frequency = (.Frequency)
                        m_SG_LOW.Amplitude = (0)
                        m_SG_LOW.RfOn = True
                        System.Threading.Thread.Sleep(100)
                        Dim _PSG As RFPath_Compensation_Data
                        _PSG = _crfpath_compensation(RFPath.SG).Get_DataByFreq(.Frequency)
                        _current_meas = _PSG.Current
                        _measurement = m_PM.AveragePower - _current_meas

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If

                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next

            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If

        End With
        m_SG_LOW.RfOn = False
        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone


        Return False

    End Function
    ''' <summary>
    ''' Transmits from the Bluetooth tester at a fixed level into the analyzer and stores the peak
    ''' marker amplitude minus that level minus the OUT_CABLE Current at the same frequency. The
    ''' analyzer is configured once before the sweep; per point only the tester and analyzer
    ''' frequencies are retuned.
    ''' </summary>
    Private Function Execute_BT(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.BT

        Dim EQUIPMENT_LEVEL As Double = -30

        m_SU.Reset()
        m_BT.Reset()
        m_SA.Reset()

        m_BT.RFGen_SetMasterBDAddress()
        System.Threading.Thread.Sleep(1000)

        m_BT.RFGen_SetRefFrequ(REFERENCE_FREQUENCY_MODE_BT)

        m_BT.RFGen_SetRFCompensation(0, 0)

        m_BT.RFGen_SetFrequency(Me._crfpath_compensation(_index)._RFPath_Compensation_Data(0).Frequency)
        m_BT.RFGen_SetPacketType(bt_edr_base.PacketType.UNM0)
        m_BT.RFGen_SetPayload("PRBS9")

        m_BT.RFGen_TxLevel(EQUIPMENT_LEVEL)

        m_BT.RFGen_RFon(True)
        m_SA.RefFrequency(REFERENCE_FREQUENCY_MODE_SA)
        m_SA.RfAttenuation = 0

        System.Threading.Thread.Sleep(1000)


        m_SA.TriggerType = SaTriggerType.ttEXTERNAL
        m_SA.TriggerHoldOff = -50
        m_SA.CenterFrequency = Me._crfpath_compensation(_index)._RFPath_Compensation_Data(0).Frequency
        m_SA.FrequencySpan = 0
        ' The reference level sits 10 above the transmit level, so -20 for the -30 used here;
        ' changing EQUIPMENT_LEVEL moves it too.
        m_SA.ReferenceLevel = EQUIPMENT_LEVEL + 10
        m_SA.ReferenceLevelOffset = 0

        m_SA.ResolutionBandwidth = (1)
        m_SA.VideoBandwidth = (3)
        m_SA.SweepTime = (0.0032)
        m_SA.TriggerType = SaTriggerType.ttEXTERNAL
        m_SA.TriggerHoldOff = -50
        m_SA.SweepContinuous = (False)
        ' When the tester's device name contains CMW, the external trigger set above is replaced
        ' by free run and the sweep time is raised from 0.0032 to 0.2.
        If (CType(m_BT, IInstrumentBase).DeviceName.Contains("CMW")) Then
            m_SA.TriggerType = SaTriggerType.ttFREE_RUN
            m_SA.SweepTime = 0.2
        End If

        RemoveHandler m_BT.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_SA.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            Dim _power_tot As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    With ._RFPath_Compensation_Data(i)
                        m_BT.RFGen_TxLevel(EQUIPMENT_LEVEL)
                        m_BT.RFGen_SetFrequency(.Frequency)

                        ' Switching the trace to clear/write before max hold discards what was
                        ' held at the previous frequency. Of the two detector settings, the later
                        ' AVERAGE is the one left in effect.
                        m_SA.TraceType(1) = TraceMode.tmCLEARWRITE
                        m_SA.CenterFrequency = .Frequency
                        m_SA.TraceType(1) = TraceMode.tmMAXHOLD
                        m_SA.TraceDetector(1) = SpectrumAnalyzerDetector.SAMPLE
                        m_SA.TraceDetector(1) = SpectrumAnalyzerDetector.AVERAGE

                        m_SA.Sweep(10)

                        m_BT.TestCaseDelay(2500)

                        m_SA.MarkerToPeak(1)
                        Dim _PSG As RFPath_Compensation_Data
                        _PSG = _crfpath_compensation(RFPath.OUT_CABLE).Get_DataByFreq(.Frequency)
                        _power_tot = _PSG.Current
                        ' For example, a marker of -34.60 with OUT_CABLE at -4.30 gives -34.60 +
                        ' 30 + 4.30 = -0.30.
                        _measurement = m_SA.MarkerAmplitude(1) - EQUIPMENT_LEVEL - _power_tot

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If

                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If


        End With
        m_BT.RFGen_RFon(False)
        AddHandler m_BT.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_SA.CommandDone, AddressOf Instrument_CommandDone


        Return False
    End Function
    ''' <summary>
    ''' Feeds the low generator at amplitude 0 into the analyzer and stores the peak marker minus
    ''' the SG Current at the same frequency. The analyzer runs zero span and free run with a
    ''' reference level of 0. Each point waits 500 ms after retuning, then 2500 through the
    ''' Bluetooth tester's TestCaseDelay, so m_BT must be loaded even though it generates nothing on
    ''' this path.
    ''' </summary>
    Private Function Execute_OUT_SA(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.OUT_SA

        m_SU.Reset()

        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False


        m_SA.Reset()
        m_SA.RefFrequency(REFERENCE_FREQUENCY_MODE_SA)
        m_SA.RfAttenuation = 10

        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_SA.CommandDone, AddressOf Instrument_CommandDone
        With m_SA
            .Reset()
            .CenterFrequency = Me._crfpath_compensation(_index)._RFPath_Compensation_Data(0).Frequency
            .FrequencySpan = 0
            .TraceType(1) = TraceMode.tmCLEARWRITE
            .TraceType(1) = TraceMode.tmMAXHOLD
            .ResolutionBandwidth = 1
            .VideoBandwidth = 3
            .SweepTime = 0.2
            .ReferenceLevel = 0
            .TriggerType = SaTriggerType.ttFREE_RUN
        End With


        With m_SG_LOW
            .Frequency = Me._crfpath_compensation(_index)._RFPath_Compensation_Data(0).Frequency
            .Amplitude = 0
            .RfOn = True
        End With

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            Dim _power_tot As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    'SG
                    With ._RFPath_Compensation_Data(i)
                        m_SG_LOW.Frequency = (.Frequency)
                        'Ref level set to 0 dBm
                        System.Threading.Thread.Sleep(500)
                        'SA
                        m_SA.CenterFrequency = .Frequency

                        m_SA.Sweep(10)

                        m_BT.TestCaseDelay(2500)

                        m_SA.MarkerToPeak(1)

                        'SG_LOW
                        Dim _PSG As RFPath_Compensation_Data
                        _PSG = _crfpath_compensation(RFPath.SG).Get_DataByFreq(.Frequency)
                        _power_tot = _PSG.Current
                        _measurement = m_SA.MarkerAmplitude(1) - _power_tot


                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If

                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If


        End With
        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_SA.CommandDone, AddressOf Instrument_CommandDone
        m_SG_LOW.RfOn = False

        Return False
    End Function
    ''' <summary>
    ''' Same measurement as OUT_CABLE: the power meter reading minus the SG Current at the same
    ''' frequency, with the switch unit only reset.
    ''' </summary>
    Private Function Execute_OUT_BT_A(ByVal _as_reference As Boolean) As Boolean

        Dim _index As Integer = RFPath.OUT_BT_A

        m_SU.Reset()

        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            Dim _power_tot As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    'SG
                    With ._RFPath_Compensation_Data(i)
                        m_SG_LOW.Frequency = (.Frequency)
                        m_SG_LOW.Amplitude = (0)
                        m_SG_LOW.RfOn = True
                        System.Threading.Thread.Sleep(100)
                        Dim _PSG As RFPath_Compensation_Data
                        _PSG = _crfpath_compensation(RFPath.SG).Get_DataByFreq(.Frequency)
                        _power_tot = _PSG.Current
                        _measurement = m_PM.AveragePower - _power_tot

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))


                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If


                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If


        End With
        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_LOW.RfOn = False

        Return False
    End Function
    ''' <summary>
    ''' Compares one new value with its reference against gdPathComp_MaxRefDiff. For example,
    ''' reference -3.20 and current -3.75 differ by 0.55, which opens the dialog with a limit of 0.5
    ''' but not with 0.6. Cancel sets the abort flag, sets the caller's Progress to ABORTED through
    ''' ByRef (VB copies it back to the property) and returns False. Ignore sets DEVIATION_LIMIT and
    ''' the errored flag and returns True. Any other result changes nothing, and once errored is set
    ''' no later deviation in the run prompts.
    ''' </summary>
    Private Function Execute__PathCompRefDiffCheck(ByVal ReferenceValue As Double, ByVal CurrentValue As Double, ByRef Progress As RFPath_Compensation_Progress) As Boolean
        Dim _diff As Double = Math.Abs(ReferenceValue - CurrentValue)
        If (_diff > gdPathComp_MaxRefDiff) And (_rfpath_compensation_errored = False) Then
            'deviate more than gdPathComp_MaxRefDiff between reference and current
            Select Case New cRFPath_Compensation_PopupDialog_Error(gdPathComp_MaxRefDiff, CurrentValue.ToString("0.00"), _diff.ToString("0.00")).ShowDialog()
                Case System.Windows.Forms.DialogResult.Cancel
                    _rfpath_compensation_aborted = True
                    Progress = RFPath_Compensation_Progress.ABORTED
                    Return False
                Case System.Windows.Forms.DialogResult.Ignore
                    Progress = RFPath_Compensation_Progress.DEVIATION_LIMIT
                    _rfpath_compensation_errored = True
            End Select

        End If
        Return True
    End Function
    ''' <summary>
    ''' Same as OUT_BT_A except that the switch unit's direct pass is activated after its reset, so
    ''' this path goes through a different switch route.
    ''' </summary>
    Private Function Execute_OUT_BT_B(ByVal _as_reference As Boolean) As Boolean

        Dim _index As Integer = RFPath.OUT_BT_B

        m_SU.Reset()
        m_SU.Activate_direct_pass()


        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            Dim _power_tot As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    With ._RFPath_Compensation_Data(i)
                        m_SG_LOW.Frequency = (.Frequency)
                        m_SG_LOW.Amplitude = (0)
                        m_SG_LOW.RfOn = True

                        System.Threading.Thread.Sleep(100)
                        Dim _PSG As RFPath_Compensation_Data
                        _PSG = _crfpath_compensation(RFPath.SG).Get_DataByFreq(.Frequency)
                        _power_tot = _PSG.Current
                        _measurement = m_PM.AveragePower - _power_tot

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If


                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If


        End With

        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_LOW.RfOn = False

        Return False
    End Function
    ''' <summary>
    ''' Measures the low generator through the switch unit's low-frequency interferer route as an
    ''' absolute power-meter reading, with nothing subtracted.
    ''' </summary>
    Private Function Execute_SG_OUT(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.SG_OUT

        m_SU.Reset()
        m_SU.Activate_low_frequencies_Interferer()

        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    With ._RFPath_Compensation_Data(i)
                        m_SG_LOW.Frequency = (.Frequency)
                        m_SG_LOW.Amplitude = (0)
                        m_SG_LOW.RfOn = True
                        System.Threading.Thread.Sleep(100)
                        _measurement = m_PM.AveragePower

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If

                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If

        End With

        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_LOW.RfOn = False
        ' If any of the four SG_LOW or SG_HIGH direct or combine paths is selected, the operator
        ' is asked whether to go on. No sets the abort flag, so Execute runs none of them and ends
        ' with the aborted summary, although paths already saved stay written.
        If _crfpath_compensation(RFPath.SG_LOW_DIRECT_OUT).Selected Or _crfpath_compensation(RFPath.SG_LOW_COMBINE_OUT).Selected Or _crfpath_compensation(RFPath.SG_HIGH_DIRECT_OUT).Selected Or _crfpath_compensation(RFPath.SG_HIGH_COMBINE_OUT).Selected Then
            If MsgBox("The remaining steps are only required for test cases RCV/CA/04/C, RCV/CA/05/C, RCV-LE/CA/04/C and RCV-LE/CA/05/C." & vbCrLf & vbCrLf & _
                      "These segments take longer to run due to the wide range of frequencies being covered." & vbCrLf & vbCrLf & _
                      "Would you like to continue with these steps?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "RF Path Compensation") = MsgBoxResult.No Then
                _rfpath_compensation_aborted = True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Measures the low generator through the interferer route with the low-pass filter, as an
    ''' absolute power-meter reading.
    ''' </summary>
    Private Function Execute_SG_LOW_DIRECT_OUT(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.SG_LOW_DIRECT_OUT

        m_SU.Reset()
        m_SU.Activate_low_frequencies_Interferer_with_low_pass_filter()

        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    With ._RFPath_Compensation_Data(i)
                        ' Only a point whose Frequency equals 1300 exactly moves the switch unit
                        ' to the interferer route without the filter. The loop never switches
                        ' back, so every point after it in the array uses that route as well.
                        If .Frequency = 1300 Then
                            m_SU.Activate_low_frequencies_Interferer()
                        End If
                        m_SG_LOW.Frequency = (.Frequency)
                        m_SG_LOW.Amplitude = (0)
                        m_SG_LOW.RfOn = True
                        System.Threading.Thread.Sleep(100)
                        _measurement = m_PM.AveragePower

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If

                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If

        End With

        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_LOW.RfOn = False

        Return False
    End Function
    ''' <summary>
    ''' Measures the low generator through the route with both interferers active, as an absolute
    ''' power-meter reading.
    ''' </summary>
    Private Function Execute_SG_LOW_COMBINE_OUT(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.SG_LOW_COMBINE_OUT

        m_SU.Reset()
        m_SU.Activate_both_Interferers()

        m_SG_LOW.Reset()
        m_SG_LOW.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_L)
        m_SG_LOW.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    With ._RFPath_Compensation_Data(i)
                        m_SG_LOW.Frequency = (.Frequency)
                        m_SG_LOW.Amplitude = (0)
                        m_SG_LOW.RfOn = True
                        System.Threading.Thread.Sleep(100)
                        _measurement = m_PM.AveragePower

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If

                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If

        End With

        AddHandler m_SG_LOW.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_LOW.RfOn = False

        Return False

    End Function
    ''' <summary>
    ''' Measures the high generator through the high-frequency interferer route as an absolute
    ''' reading, using the SG_H reference setting. The early return comes before Progress is
    ''' touched, so the path keeps the RUNNING set by Execute, and Save then records WRITE_ERROR
    ''' without writing.
    ''' </summary>
    Private Function Execute_SG_HIGH_DIRECT_OUT(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.SG_HIGH_DIRECT_OUT
        ' Without the high-frequency generator (not loaded) the path is not performed.
        If m_SG_HIGH Is Nothing Then Return False

        m_SU.Reset()
        m_SU.Activate_high_frequencies_Interferer()

        m_SG_HIGH.Reset()
        m_SG_HIGH.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_H)
        m_SG_HIGH.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_HIGH.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    With ._RFPath_Compensation_Data(i)
                        m_SG_HIGH.Frequency = (.Frequency)
                        m_SG_HIGH.Amplitude = (0)
                        m_SG_HIGH.RfOn = True
                        System.Threading.Thread.Sleep(100)
                        _measurement = m_PM.AveragePower

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If


                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If

        End With

        AddHandler m_SG_HIGH.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_HIGH.RfOn = False

        Return False


    End Function
    ''' <summary>
    ''' Works like SG_HIGH_DIRECT_OUT but through the route with both interferers active; the same
    ''' early return and its effect on Save apply.
    ''' </summary>
    Private Function Execute_SG_HIGH_COMBINE_OUT(ByVal _as_reference As Boolean) As Boolean
        Dim _index As Integer = RFPath.SG_HIGH_COMBINE_OUT
        ' Without the high-frequency generator (not loaded) the path is not performed.
        If m_SG_HIGH Is Nothing Then Return False

        m_SU.Reset()
        m_SU.Activate_both_Interferers()

        m_SG_HIGH.Reset()
        m_SG_HIGH.RefFrequency(REFERENCE_FREQUENCY_MODE_SG_H)
        m_SG_HIGH.RfOn = False

        m_PM.Reset()

        RemoveHandler m_SG_HIGH.CommandDone, AddressOf Instrument_CommandDone
        RemoveHandler m_PM.CommandDone, AddressOf Instrument_CommandDone

        With Me._crfpath_compensation(_index)
            Dim i As Integer
            Dim _measurement As Double
            .Progress = RFPath_Compensation_Progress.RUNNING
            For i = 0 To ._RFPath_Compensation_Data.Length - 1
                If (_rfpath_compensation_aborted = False) Then
                    With ._RFPath_Compensation_Data(i)
                        m_SG_HIGH.Frequency = (.Frequency)
                        m_SG_HIGH.Amplitude = (0)
                        m_SG_HIGH.RfOn = True
                        System.Threading.Thread.Sleep(100)
                        _measurement = m_PM.AveragePower

                        .Previous = .Current
                        .Current = _measurement
                        If (_as_reference) Then .Reference = .Current
                    End With

                    RaiseEvent New_RFPath_Compensation_Data(._RFPath_Compensation_Data(i), ._Tolerance, True, 100 * i / (._RFPath_Compensation_Data.Length - 1))

                    If Execute__PathCompRefDiffCheck(._RFPath_Compensation_Data(i).Reference, ._RFPath_Compensation_Data(i).Current, .Progress) = True Then
                    Else
                        Exit For
                    End If


                Else
                    .Progress = RFPath_Compensation_Progress.ABORTED
                    Exit For
                End If
            Next
            If (_rfpath_compensation_aborted = False And _rfpath_compensation_errored = False) Then
                .Progress = RFPath_Compensation_Progress.COMPLETED
            End If

        End With

        AddHandler m_SG_HIGH.CommandDone, AddressOf Instrument_CommandDone
        AddHandler m_PM.CommandDone, AddressOf Instrument_CommandDone
        m_SG_HIGH.RfOn = False

        Return False
    End Function

    ''' <summary>
    ''' Two default indexers give access to a path's compensation object either by array index or by
    ''' RFPath, as in controller(RFPath.SG) or controller(3). An index outside the array throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default ReadOnly Property RFPath_Compensation(ByVal _index As Integer) As cRFPath_Compensation
        Get
            Return _crfpath_compensation(_index)
        End Get
    End Property
    Default ReadOnly Property RFPath_Compensation(ByVal _rfpath As RFPath) As cRFPath_Compensation
        Get
            Return _crfpath_compensation(_rfpath)
        End Get
    End Property
    ''' <summary>
    ''' A path that is not EXPIRED reports EXPIRED_DEPENDENCY when any direct dependency is EXPIRED;
    ''' only EXPIRED in a dependency counts, not EXPIRED_DEPENDENCY. Reading this property writes
    ''' the result back into the object's Status, so later reads of Status see it.
    ''' </summary>
    ReadOnly Property RFPath_Status(ByVal _rfpath As RFPath) As RFPath_Compensation_Status
        Get
            Dim _index As Integer = _rfpath
            Dim _rfpath_status As RFPath_Compensation_Status = _crfpath_compensation(_index).Status
            Dim _rfpath_dep() As RFPath = _crfpath_compensation(_index).Dependencies
            If Not (_rfpath_dep Is Nothing) Then
                If Not (_rfpath_status = RFPath_Compensation_Status.EXPIRED) Then
                    'Returns EXPIRED_DEPENDENCY if not EXPIRED and any of the dependency is EXPIRED
                    Dim _rfpath_d As RFPath, _index_d As Integer
                    For Each _rfpath_d In _rfpath_dep
                        _index_d = _rfpath_d
                        If _crfpath_compensation(_index_d).Status = RFPath_Compensation_Status.EXPIRED Then
                            _rfpath_status = RFPath_Compensation_Status.EXPIRED_DEPENDENCY
                            Exit For
                        End If
                    Next
                End If
            End If
            _crfpath_compensation(_index).Status = _rfpath_status
            Return _crfpath_compensation(_index).Status
        End Get
    End Property
    ReadOnly Property RFPath_Progress(ByVal _rfpath As RFPath) As RFPath_Compensation_Progress
        Get
            Return _crfpath_compensation(_rfpath).Progress
        End Get
    End Property
    ''' <summary>
    ''' An OKAY path reports INVALID_DEPENDENCY when any direct dependency's stored error is not
    ''' OKAY, and the result is written back into the object. Because that write makes the path
    ''' non-OKAY, a path queried later that depends on it is marked too, so the result can spread
    ''' along chains in query order.
    ''' </summary>
    ReadOnly Property RFPath_Error(ByVal _rfpath As RFPath) As RFPath_Compensation_Error
        Get
            Dim _index As Integer = _rfpath
            Dim _rfpath_error As RFPath_Compensation_Error = _crfpath_compensation(_index).Error_
            Dim _rfpath_dep() As RFPath = _crfpath_compensation(_index).Dependencies
            If Not (_rfpath_dep Is Nothing) Then
                If (_rfpath_error = RFPath_Compensation_Error.OKAY) Then
                    'Returns INVALID_DEPENDENCY if OKAY and any of the dependencies is not OKAY
                    Dim _rfpath_d As RFPath, _index_d As Integer
                    For Each _rfpath_d In _rfpath_dep
                        _index_d = _rfpath_d
                        If _crfpath_compensation(_index_d).Error_ <> RFPath_Compensation_Error.OKAY Then
                            _rfpath_error = RFPath_Compensation_Error.INVALID_DEPENDENCY
                            Exit For
                        End If
                    Next
                End If
            End If
            _crfpath_compensation(_index).Error_ = _rfpath_error
            Return _crfpath_compensation(_index).Error_
        End Get

    End Property
    ''' <summary>
    ''' Returns the value computed at construction by Assign_Recommended_Selections.
    ''' </summary>
    ReadOnly Property RFPath_Recommended_Selection(ByVal _rfpath As RFPath) As Boolean
        Get
            Return _rfpath_compensation_reco_sel(_rfpath)
        End Get
    End Property
    ''' <summary>
    ''' Exposes the run-wide stop flag. Setting it to True stops a running sweep at its next point.
    ''' It must be set back to False before Execute can run any path again on this instance.
    ''' </summary>
    Public Property RFPath_Compensation_Aborted() As Boolean
        Get
            Return _rfpath_compensation_aborted
        End Get
        Set(ByVal value As Boolean)
            _rfpath_compensation_aborted = value
        End Set

    End Property
    ''' <summary>
    ''' Runs one compensation session. It loads the instruments and applies the reference clock
    ''' mode, then walks the RFPath values in enum order and measures each selected path. For each
    ''' one it shows the setup dialog when Get_Dialog allows, dispatches to the Execute_* method and
    ''' saves unless the simulated configuration is active. At the end it shows a summary, a cabling
    ''' reminder, and closes the instruments. With _as_reference, every measured point also becomes
    ''' the new reference.
    ''' </summary>
    Public Function Execute(ByVal _as_reference As Boolean) As Boolean
        RaiseEvent RFPath_Compensation_Execution_Message("----------------RF Path Compensation initiated at " & Now.ToString & vbCrLf, False)
        Initialize_Instruments()
        SetReferenceFrequencyMode(GetReferenceClockMode())

        Dim run As Boolean
        Dim _rfpath As RFPath
        Dim _index As Integer
        For Each _rfpath In [Enum].GetValues(GetType(RFPath))
            _index = _rfpath
            If (_crfpath_compensation(_index).Selected) Then
                run = False
                If (_rfpath_compensation_aborted = True) Then
                    Exit For ' exit if aborted by user

                Else
                    ' Progress is set to RUNNING before the setup dialog. If the dialog is
                    ' cancelled, the loop exits with this path still RUNNING and unsaved.
                    _crfpath_compensation(_index).Progress = RFPath_Compensation_Progress.RUNNING
                    RaiseEvent RFPath_Compensation_Path_Initiated(_index)

                    If Get_Dialog(_rfpath) Then
                        Dim myDialog As New cRFPath_Compensation_Dialog1(_crfpath_compensation(_index).Picture_Path, _crfpath_compensation(_index).Instructions, _crfpath_compensation(_index).Title)
                        myDialog.StartPosition = FormStartPosition.CenterScreen
                        If myDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                            _rfpath_compensation_aborted = True
                            Exit For
                        End If
                    End If
                    ' A path's outcome is carried by its Progress, which Save inspects, not by the
                    ' value assigned to run.
                    Select Case _rfpath
                        Case RFPath.SG : run = Execute_SG(_as_reference)
                        Case RFPath.OUT_CABLE : run = Execute_OUT_CABLE(_as_reference)
                        Case RFPath.BT : run = Execute_BT(_as_reference)
                        Case RFPath.OUT_SA : run = Execute_OUT_SA(_as_reference)
                        Case RFPath.OUT_BT_A : run = Execute_OUT_BT_A(_as_reference)
                        Case RFPath.OUT_BT_B : run = Execute_OUT_BT_B(_as_reference)
                        Case RFPath.SG_OUT : run = Execute_SG_OUT(_as_reference)
                        Case RFPath.SG_LOW_DIRECT_OUT : run = Execute_SG_LOW_DIRECT_OUT(_as_reference)
                        Case RFPath.SG_LOW_COMBINE_OUT : run = Execute_SG_LOW_COMBINE_OUT(_as_reference)
                        Case RFPath.SG_HIGH_DIRECT_OUT : run = Execute_SG_HIGH_DIRECT_OUT(_as_reference)
                        Case RFPath.SG_HIGH_COMBINE_OUT : run = Execute_SG_HIGH_COMBINE_OUT(_as_reference)
                    End Select

                    ' In the simulated configuration, recognized by a file name containing
                    ' gs_DefaultInstrumentConfigurationFile_Sim, results stay only in memory and
                    ' no file is overwritten.
                    If Not guActiveInstrumentConfiguration.InstrumentConfigurationFileName.Contains(gs_DefaultInstrumentConfigurationFile_Sim) Then
                        Save(_rfpath, _as_reference)
                    End If
                    RaiseEvent RFPath_Compensation_Path_Completed(_index)
                End If
            End If
        Next
        ' Summary priority: an abort comes first, shown as critical even if some paths were
        ' already saved. Simulated mode comes next, then the errored flag set by an Ignore, and
        ' otherwise success.
        If Not (_rfpath_compensation_aborted) Then
            If guActiveInstrumentConfiguration.InstrumentConfigurationFileName.Contains(gs_DefaultInstrumentConfigurationFile_Sim) Then
                MsgBox("Path Compensation was executed in simulated mode. Files were not overwritten for any paths." & vbCrLf & "Click Ok to continue.", MsgBoxStyle.Information, "RF Path Compensation")
            ElseIf Not (_rfpath_compensation_errored) Then
                MsgBox("Path Compensation was executed and files were written successfully for all the selected paths." & vbCrLf & "Click Ok to continue.", MsgBoxStyle.Information, "RF Path Compensation")
            Else
                MsgBox("Path Compensation was executed and some measurements were outside the deviation limit for the selected paths." & vbCrLf & "There was likely an issue during path compensation. Increase the Path Compensation Deviation Limit or perform a new reference path measurement to clear this error." & vbCrLf & "Click Ok to continue.", MsgBoxStyle.Information, "RF Path Compensation")
            End If
        Else
            MsgBox("Path Compensation was aborted and files were not overwritten! Please refer to the report for more information." & vbCrLf & "Previous path compensation data will be used...", MsgBoxStyle.Critical, "RF Path Compensation")
        End If
        MsgBox("Please remember to reconfigure the cable connections to their original state before initiating a test session." & vbCrLf & "Click Ok to continue.", MsgBoxStyle.Information, "RF Path Compensation")

        Close_Instruments()
        RaiseEvent RFPath_Compensation_Execution_Message("----------------RF Path Compensation completed at " & Now.ToString & vbCrLf, False)

    End Function
    ''' <summary>
    ''' For every path, copies references from its ref_ file through Read_Reference, which already
    ''' saves, then calls Save again under the same Progress rules. A missing reference file shows a
    ''' message box for that path and the loop continues. Only an exception escaping both calls ends
    ''' the loop and returns False.
    ''' </summary>
    Public Function Copy_References() As Boolean
        Try
            Dim _index As Integer, run As Boolean
            For Each _rfpath As RFPath In [Enum].GetValues(GetType(RFPath))
                _index = _rfpath
                run = False
                run = Read_Reference(_rfpath)
                run = Save(_rfpath, False)
            Next
            Return True
        Catch ex As Exception
            MsgBox("Error Copying Reference Files!")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a table with one line per path and returns True only when every path, including its
    ''' dependencies, is OKAY and is CURRENT or EXPIRING. With _showbox, a box appears only when
    ''' something is wrong, and the error text is preferred over the expiry text.
    ''' </summary>
    Public Function Get_Error_Status(ByVal _showbox As Boolean) As Boolean
        Dim Error_Status As Boolean = False
        Dim Status As Boolean = True
        Dim _string As String = ""
        Dim _enumstring As String
        Dim _linestring As String
        Dim _rfpath As RFPath, _index As Integer
        For Each _rfpath In [Enum].GetValues(GetType(RFPath))
            _index = _rfpath
            _enumstring = RFPath_Compensation_Error.OKAY.ToString
            ' An error takes precedence, and the status is checked only when the error is OKAY. A
            ' star marks the entry that failed. These property reads also write the
            ' dependency-derived values back into each path object.
            If Not (RFPath_Error(_index) = RFPath_Compensation_Error.OKAY) Then
                Error_Status = True
                _enumstring = RFPath_Error(_index).ToString & "*"
            ElseIf Not (Me.RFPath_Status(_index) = RFPath_Compensation_Status.CURRENT _
                 Or Me.RFPath_Status(_index) = RFPath_Compensation_Status.EXPIRING) Then
                Status = False
                _enumstring = Me.RFPath_Status(_index).ToString & "*"
            End If
            ' Tabs pad the name into a column: SG, BT, OUT_SA, SG_OUT and OUT_BT_B get three tabs,
            ' OUT_CABLE and OUT_BT_A two, all others one. For example, SG is followed by three
            ' tabs and then " --> OKAY".
            _linestring = vbTab
            If (_rfpath = RFPath.SG Or _rfpath = RFPath.BT Or _rfpath = RFPath.OUT_SA Or _rfpath = RFPath.SG_OUT Or _rfpath = RFPath.OUT_BT_B) Then
                _linestring &= vbTab & vbTab
            ElseIf (_rfpath = RFPath.OUT_CABLE Or _rfpath = RFPath.OUT_BT_A) Then
                _linestring &= vbTab
            End If
            _string &= _rfpath.ToString & _linestring & " --> " & _enumstring & vbCrLf
        Next
        _string &= vbCrLf
        If (_showbox = True) Then
            If (Error_Status = True) Then
                MsgBox(_string & "Error detected in RF Path Compensation Data." & vbCrLf & _
                       "Please perform Path Compensation on the selected paths!", vbMsgBoxSetForeground + vbCritical, "Bluetooth RF Path Compensation Status")
            ElseIf (Status = False) Then
                MsgBox(_string & "Path Compensation Data has expired." & vbCrLf & _
                      "Please perform Path Compensation on the selected paths!", vbMsgBoxSetForeground + vbCritical + vbQuestion, "Bluetooth RF Path Compensation Status")
            End If
        End If
        Return (Not Error_Status And Status)
    End Function
    ''' <summary>
    ''' Looks up a path's stored Current at _freq through Get_Data and returns the validity from
    ''' Get_Data_Validity. It appends one tab-separated line to RFPC_Retrieve.Log under gsStartPath
    ''' for every lookup. Any exception, including one from logging, returns False, and _comp may
    ''' already hold the looked-up value by then.
    ''' </summary>
    Public Function GetCurrentData(ByVal _rfpath As RFPath, ByVal _freq As Double, ByRef _comp As Double, ByRef _error_string As String) As Boolean
        Dim _pathdata As RFPath_Compensation_Data, _sw As StreamWriter, _valid As Boolean
        Try
            _pathdata = Me._crfpath_compensation(_rfpath).Get_Data(_freq)
            _comp = _pathdata.Current

            _valid = Me._crfpath_compensation(_rfpath).Get_Data_Validity(_freq)
            Dim _filename_logging As String = gsStartPath & "\RFPC_Retrieve.Log"
            If File.Exists(_filename_logging) Then
                Dim myfile As New FileInfo(_filename_logging)
                ' Once the log exceeds 5 MiB times gdErrorLogFileSizeInMegabyte it is deleted, not
                ' truncated; with a setting of 2 the limit is 1024*1024*5*2 = 10,485,760 bytes.
                If myfile.Length > 1024 * 1024 * 5 * gdErrorLogFileSizeInMegabyte Then File.Delete(_filename_logging)
            End If
            _sw = New StreamWriter(_filename_logging, True)
            ' Frequency is written without decimals and the value with two, for example OUT_SA,
            ' 2441, -3.27, True, @ and the time, separated by tabs.
            _sw.WriteLine(_rfpath.ToString & vbTab & _freq.ToString("#0") & vbTab & _comp.ToString("#0.00") & vbTab & _
                          _valid.ToString & vbTab & "@" & vbTab & Now.ToString)
            _sw.Close()
            Return _valid

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns the magnitude of the stored value, so -3.27 becomes 3.27. On False, _comp is left as
    ''' GetCurrentData set it, possibly signed.
    ''' </summary>
    Public Function GetCompensationForCurrentRF(ByVal _rfpath As RFPath, ByVal _freq As Double, ByRef _comp As Double) As Boolean
        If GetCurrentData(_rfpath, _freq, _comp, "") Then
            _comp = Math.Abs(_comp)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the stored value with its sign unchanged.
    ''' </summary>
    Public Function GetGainForCurrentRF(ByVal _rfpath As RFPath, ByVal _freq As Double, ByRef _comp As Double) As Boolean
        If GetCurrentData(_rfpath, _freq, _comp, "") Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Imports legacy data only when no per-path rfpc file exists; a single existing file for any
    ''' path skips migration. The four legacy files are imported in a fixed order, so a later one
    ''' overwrites earlier values for the same path and frequency. The message names only the last
    ''' file name checked, and the function's result stays False.
    ''' </summary>
    Public Function Migrate_FromLegacy() As Boolean
        Dim _filename_tmp As String = ""
        Migrate_FromLegacy = False

        Dim _path_xml_found As Boolean = False
        For Each _rfpath As RFPath In [Enum].GetValues(GetType(RFPath))
            Dim _index As Integer = _rfpath
            _filename_tmp = gsCalFilePath & "rfpc_" & _index.ToString("00") & "_" & _rfpath.ToString.ToLower & ".xml"
            If File.Exists(_filename_tmp) Then
                _path_xml_found = True
            End If
        Next

        If Not (_path_xml_found) Then
            RaiseEvent RFPath_Compensation_Execution_Message("Path Compensation files not found at " & _filename_tmp & ". Attempting to loading legacy data...", False)
            Copy_LegacyRFC("rfc.xml")
            Copy_LegacyRFC("rfc_sg_com_out.xml")
            Copy_LegacyRFC("rfc_sg_dir_out.xml")
            Copy_LegacyRFC("rfc_sg_low.xml")
        End If
    End Function
    ''' <summary>
    ''' Loads every path's record from live or fake files.
    ''' </summary>
    Public Sub New(ByVal useLiveData As Boolean)
        Dim _index As Integer
        For Each _rfpath As RFPath In [Enum].GetValues(GetType(RFPath))
            _index = _rfpath
            If useLiveData Then
                Initialize_RFPath(_index)
            Else
                Initialize_RFPath_FakeData(_index)
            End If
        Next
        ' Recommendations are computed only after the loop, because they read the Selected flags
        ' of dependencies, and each path's flag is set only when that path is initialized.
        Assign_Recommended_Selections()
    End Sub

End Class
