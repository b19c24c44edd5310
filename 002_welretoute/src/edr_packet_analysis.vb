''' <summary>
''' Turns a captured burst of I/Q samples into amplitude, phase and frequency-deviation traces, then
''' locates and decodes bit patterns in them. IQ_Analyze produces A, Rad, Dev and Rad_Dev_pi, the
''' traces the other methods take as input. The FSK searches and decoders slice Dev against zero
''' once per symbol, stepping spc = Ts / TI samples. The PSK decoders and searches compare
''' symbol-spaced phase steps of Rad with ideal angles. corrected_Phase_and_Deviation rebuilds phase
''' from Dev, Rad_Dev_pi and an offset such as get_initial_frequency_error returns, for
''' get_sampling_phases and compensate_with_complex_conjugate to work on; every member is Shared and
''' no state is kept between calls.
''' </summary>
Public Class edr_packet_analysis


    ''' <summary>
    ''' Fills the caller's arrays in place and always returns True. Each sample n gets amplitude
    ''' sqrt(I²+Q²) and angle Atan2(Q, I) in (-π, π]. Each neighbouring pair then gets a phase step
    ''' folded into [-π, π], and Dev(n) = step / (2π·TI). I, Q, t, A and Rad need at least 40810
    ''' elements and Dev and Rad_Dev_pi at least 40809, or the fixed loop bounds throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function IQ_Analyze(ByVal TI As Double, ByVal Ts As Double, ByVal I() As Single, ByVal Q() As Single, _
                                       ByVal t() As Single, ByVal A() As Single, ByVal Rad() As Single, _
                                                ByVal Dev() As Single, ByVal Rad_Dev_pi() As Single) As Boolean

        Dim n As Integer
        Dim Rad_Dev() As Single

        ' Local scratch for the folded step of each pair n, n + 1; only Dev and Rad_Dev_pi carry
        ' it out of the method.
        ReDim Rad_Dev(40808)


        ' All angles are computed first because the second loop reads Rad(n + 1).
        For n = 0 To 40809 Step 1
            t(n) = (TI / Ts) * n
            A(n) = Math.Sqrt((I(n) * I(n)) + (Q(n) * Q(n)))
            Rad(n) = Math.Atan2(Q(n), I(n))
        Next n

        For n = 0 To 40808 Step 1

            ' A raw step beyond ±π means Atan2 wrapped between the two samples. Example: Rad(n) =
            ' 3.0 and Rad(n+1) = -3.0 give -6.0, which is below -π, so the step becomes 2π - 6.0 ≈
            ' 0.283 and Rad_Dev_pi(n) = +2π.
            If ((Rad(n + 1)) - Rad(n)) > Math.PI Then

                Rad_Dev(n) = (((Rad(n + 1)) - Rad(n)) - (2 * Math.PI))
                ' Rad_Dev_pi keeps the correction so that Rad(n) = Rad(n+1) - Rad_Dev(n) +
                ' Rad_Dev_pi(n) holds in all three branches; corrected_Phase_and_Deviation relies
                ' on that identity when it rebuilds the phase.
                Rad_Dev_pi(n) = -(2 * Math.PI)

            ElseIf ((Rad(n + 1)) - Rad(n)) < -Math.PI Then

                Rad_Dev(n) = ((2 * Math.PI) + ((Rad(n + 1)) - Rad(n)))
                Rad_Dev_pi(n) = (2 * Math.PI)
            Else
                Rad_Dev(n) = (Rad(n + 1)) - Rad(n)
                Rad_Dev_pi(n) = 0
            End If

            ' Folded step per sample divided by 2π·TI; a step of 0.283 rad with TI = 1e-6 gives
            ' about 45,000.
            Dev(n) = Rad_Dev(n) / (2 * Math.PI * TI)

        Next n

        Return True

    End Function

    ''' <summary>
    ''' Cuts the array right after the first element that contains "NAN", keeping that element as
    ''' the new last one; ByRef lets the shortened array replace the caller's. Example: {"0.1",
    ''' "0.2", "NAN", "0.3"} becomes {"0.1", "0.2", "NAN"}. The last element is never tested.
    ''' fnCheckPhaseDifferenceForSyncSeqAndTrailer never converts the last element, so the kept
    ''' "NAN" is not parsed there. Always returns True.
    ''' </summary>
    Public Shared Function fnPrepareDataForAnalyze(ByRef PhaseDifferencePayLoad() As String) As Boolean

        Dim i As Int16 = 0
        Do While i < PhaseDifferencePayLoad.Length - 1
            If PhaseDifferencePayLoad(i).IndexOf("NAN") >= 0 Then
                ' ReDim Preserve shrinks Length to i + 1, so the loop test fails on the next pass
                ' and the scan ends here.
                ReDim Preserve PhaseDifferencePayLoad(i)
            End If

            i = i + 1
        Loop

        Return True

    End Function

    ''' <summary>
    ''' Finds where the sync sequence starts in a list of symbol phase values and counts bit errors
    ''' there and in the trailer. Leading values below 0.1 in magnitude are skipped. From the first
    ''' larger value on, each start position is scored by comparing SyncSeq_Ideal.Length - 1 values
    ''' with the ideal ones through fnGetBER_OfTwoSymbols, and the lowest score and its position are
    ''' kept. After 11 tested positions the search jumps straight to the trailer check.
    ''' SyncSeq_Real, Trailer_Real and both BER values are outputs.
    ''' </summary>
    Public Shared Function fnCheckPhaseDifferenceForSyncSeqAndTrailer _
                            (ByVal PhaseDifferencePayload() As String, ByVal Packettype As bt_edr_base.PacketType, _
                                ByVal SyncSeq_Ideal() As Double, ByRef SyncSeq_Real() As Double, _
                                       ByRef Trailer_Real() As Double, _
                                               ByRef BER_SyncSeq As Double, ByRef BER_Trailer As Double) As Boolean
        Dim PREAMBLE_LENGTH As Integer
        Dim Bercount_sync_seq As Integer
        Dim Bercount_trailer As Integer
        Dim Trailer_ideal As Double() = New Double(2) {}
        Dim PhaseDifferencePayloadDouble As Double()
        Dim TestCount As Integer
        Dim PacketHasStarted As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim ElementToStartWith As Integer

        ' ReDim takes an upper bound, so both output arrays get one slot more than their ideal
        ' counterparts, and only the first Length - 1 slots of each ideal are compared and written
        ' below.
        ReDim Trailer_Real(Trailer_ideal.Length)
        ReDim SyncSeq_Real(SyncSeq_Ideal.Length)

        'Ein vollständiger Fehler ist 10
        BER_SyncSeq = 10
        Bercount_sync_seq = 10

        BER_Trailer = 2
        Bercount_trailer = 10
        ' BER_SyncSeq starts at 10, so a start position is taken only with fewer than 10 bit
        ' errors. If none qualifies, ElementToStartWith stays at 99 and the sync and trailer
        ' windows are read from there.
        ElementToStartWith = 99
        PacketHasStarted = False
        TestCount = 0
        ReDim PhaseDifferencePayloadDouble(PhaseDifferencePayload.Length - 1)

        ' For any other packet type Trailer_ideal stays all zero and PREAMBLE_LENGTH stays 0.
        ' fnGetBitsFromSymbol also returns empty strings for those types, so every comparison
        ' counts zero errors.
        Select Case Packettype
            Case bt_edr_base.PacketType.TWO_DH1
                Trailer_ideal(0) = 0.25
                Trailer_ideal(1) = 0.25
                PREAMBLE_LENGTH = 242

            Case bt_edr_base.PacketType.THREE_DH1
                Trailer_ideal(0) = 0
                Trailer_ideal(1) = 0
                PREAMBLE_LENGTH = 242
        End Select

        'Hier wird das Phasen_ payload string array in ein phasepayload double array konvertiert
        i = 0
        j = 0
        ' Stops one short of the end, so the last string is never passed to CDbl and its double
        ' stays 0. CDbl parses with the current culture, so the strings must use its decimal
        ' separator.
        Do While (i < PhaseDifferencePayload.Length - 1)
            PhaseDifferencePayloadDouble(i) = CDbl(PhaseDifferencePayload(i))
            i = i + 1
        Loop

        i = 0
        Do While (i < PhaseDifferencePayload.Length - 1)

            ' Once one value reaches 0.1 in magnitude, PacketHasStarted stays True and every later
            ' position is tested whatever its size.
            If ((PacketHasStarted = False) And (Math.Abs(PhaseDifferencePayloadDouble(i)) < 0.1)) Then

                i = i + 1
                Continue Do
            End If
            PacketHasStarted = True

            ' TestCount counts tested start positions; when it reaches 11 the search leaves
            ' through skip1, jumping past the copy-back loop below. SyncSeq_Real then holds the
            ' window of the last position tested.
            If (TestCount > 10) Then

                GoTo skip1
            End If

            TestCount = TestCount + 1
            j = 0
            Bercount_sync_seq = 0

            ' Reads values i to i + Length - 2, which must lie inside the converted array. Example
            ' under TWO_DH1: ideal {0.25, 0.75} against real {0.3, -0.7} adds 0 for the first pair
            ' and 1 for the second ("11" against "01").
            Do While (j < SyncSeq_Ideal.Length - 1)
                SyncSeq_Real(j) = PhaseDifferencePayloadDouble(i + j) ' Syncseqreal richtig und vollständig beschrieben
                Bercount_sync_seq = Bercount_sync_seq + fnGetBER_OfTwoSymbols(SyncSeq_Real(j), SyncSeq_Ideal(j), Packettype, 0.1)
                j = j + 1
            Loop

            ' Strictly smaller, so on a tie the earlier position is kept.
            If Bercount_sync_seq < BER_SyncSeq Then
                BER_SyncSeq = Bercount_sync_seq
                ElementToStartWith = i
            End If
            i = i + 1
        Loop

        ' Reached when the payload ends before 11 positions were tested: the window of the best
        ' position is copied back over that of the last one tested.
        For j = 0 To SyncSeq_Ideal.Length - 2

            SyncSeq_Real(j) = PhaseDifferencePayloadDouble(ElementToStartWith + j) ' Syncseqreal richtig und vollständig beschrieben

        Next


skip1:

        j = 0
        Bercount_trailer = 0

        'Jetzt wird für anfangssequenz davon der Trailer herausgefiltert
        For j = 0 To Trailer_ideal.Length - 2

            ' The trailer is read PREAMBLE_LENGTH values after the chosen start and is two values
            ' long, since Trailer_ideal.Length - 2 is 1.
            Trailer_Real(j) = PhaseDifferencePayloadDouble(ElementToStartWith + PREAMBLE_LENGTH + (j)) ' trailer_real richtig und vollständig beschrieben

            Bercount_trailer = Bercount_trailer + fnGetBER_OfTwoSymbols(Trailer_Real(j), Trailer_ideal(j), Packettype, 0.1)
        Next
        ' BER_Trailer starts at 2, so it is lowered only when the two trailer values together show
        ' fewer than 2 bit errors.
        If Bercount_trailer < BER_Trailer Then

            BER_Trailer = Bercount_trailer
        End If

        If BER_SyncSeq > 10 Then Return False

        Return True

    End Function
    ''' <summary>
    ''' Counts differing bit positions between the slices of two symbols, walking the first symbol's
    ''' bit string. Example under TWO_DH1: 0.3 slices to "00" and -0.7 to "11", giving 2. For packet
    ''' types that fnGetBitsFromSymbol does not handle, both strings are empty and the count is 0.
    ''' </summary>
    Public Shared Function fnGetBER_OfTwoSymbols _
                                    (ByVal Symbol1 As Double, ByVal Symbol2 As Double, ByVal PacketType As bt_edr_base.PacketType, ByVal MaxDeltaShift As Double) As Integer

        Dim BerCount As Integer = 0
        Dim SumBits1 As String = fnGetBitsFromSymbol(Symbol1, PacketType, MaxDeltaShift)
        Dim Sumbits2 As String = fnGetBitsFromSymbol(Symbol2, PacketType, MaxDeltaShift)

        For i As Integer = 0 To SumBits1.Length - 1
            If SumBits1.Substring(i, 1) <> Sumbits2.Substring(i, 1) Then BerCount = BerCount + 1
        Next

        Return BerCount

    End Function


    ''' <summary>
    ''' Slices a symbol value to a bit string by its distance to ideal points. The If chain is
    ''' tested in order, so a value on a boundary takes the first matching branch. TWO_DH1 uses
    ''' ±0.25 and ±0.75 with half-width 0.25. THREE_DH1 uses multiples of 0.25 with half-width
    ''' 0.125, and +1 and -1 both give "110". Values outside every window give "ERROR"; any other
    ''' packet type gives an empty string.
    ''' </summary>
    Public Shared Function fnGetBitsFromSymbol(ByVal Symbol As Double, ByVal PacketType As bt_edr_base.PacketType, ByVal MaxDeltaShift As Double) As String

        Dim Result As String = ""
        Select Case PacketType

            Case bt_edr_base.PacketType.TWO_DH1

                ' The only strict test. 0.5 is exactly 0.25 from both 0.25 and 0.75, so it fails
                ' here and becomes "01". 0.0 misses here too and falls through to "10", since |0 +
                ' 0.25| = 0.25.
                If Math.Abs(Symbol - 0.25) < 0.25 Then
                    Result = "00"
                ElseIf Math.Abs(Symbol - 0.75) <= 0.25 Then
                    Result = "01"
                ElseIf Math.Abs(Symbol + 0.75) <= 0.25 Then
                    Result = "11"
                ElseIf Math.Abs(Symbol + 0.25) <= 0.25 Then
                    Result = "10"
                Else
                    Result = "ERROR"
                End If

            Case bt_edr_base.PacketType.THREE_DH1

                ' Example: 0.125 lies within 0.125 of 0 and gives "000" before the 0.25 window is
                ' tried; 0.375 gives "001".
                If Math.Abs(Symbol - 0#) <= 0.125 Then
                    Result = "000"
                ElseIf Math.Abs(Symbol - 0.25) <= 0.125 Then
                    Result = "001"
                ElseIf Math.Abs(Symbol - 0.5) <= 0.125 Then
                    Result = "011"
                ElseIf Math.Abs(Symbol - 0.75) <= 0.125 Then
                    Result = "010"
                ElseIf Math.Abs(Symbol - 1#) <= 0.125 Or Math.Abs(Symbol + 1#) <= 0.125 Then
                    Result = "110"
                ElseIf Math.Abs(Symbol + 0.75) <= 0.125 Then
                    Result = "111"
                ElseIf Math.Abs(Symbol + 0.5) <= 0.125 Then
                    Result = "101"
                ElseIf Math.Abs(Symbol + 0.25) <= 0.125 Then
                    Result = "100"
                Else
                    Result = "ERROR"
                End If

        End Select

        Return Result

    End Function

    ''' <summary>
    ''' Returns the sample indices where Dev shows two alternating five-symbol patterns 67 symbols
    ''' apart. At each start, the sign of Dev picks "10101" or "01010", and the next four
    ''' symbol-spaced samples must continue it. Then the sign at 67 symbols picks the pattern again,
    ''' and the samples at 67 to 71 symbols must match it in full. A symbol reads 1 only when Dev is
    ''' above zero.
    ''' </summary>
    Public Shared Function find_Preamble_Trailer(ByVal Dev() As Single, ByVal TI As Double, ByVal Ts As Double, ByVal packetlength As Integer) As Integer()

        Dim i As Integer
        Dim GFSK_sample As Integer
        Dim find_ab() As Integer = New Integer(0) {}
        Dim calc_ab() As Integer
        Dim Threshold As Integer = 0
        Dim Counter As Integer = 0 'Anzahl gefundener möglicher stellen für preamble trailer startpunkte
        Dim Preamble_string As String = "10101"
        Dim Trailer_string As String = "01010"
        Dim Preamble_bit_found As Boolean = False
        Dim Preamble_found As Boolean = False
        Dim BitSeq As String = "2"
        ' Integer conversion rounds Ts / TI to the nearest whole number, halves to even, so a
        ' ratio of 4.5 gives spc = 4 and all offsets below are whole samples.
        Dim spc As Integer = Ts / TI
        Dim z2 As String
        ReDim calc_ab(1)

        'Schleife geht durch die Samples und prüft an jeder Stelle, ob dort ein Präambel-/Trailer-Bitmuster beginnt
        GFSK_sample = 0

        ' Starts stop packetlength samples before the end, so packetlength must cover the 71·spc
        ' reach of the second window (284 samples for spc = 4) for the reads to stay inside Dev.
        Do Until (GFSK_sample > Dev.Length - 1 - packetlength)

            Preamble_bit_found = False
            Preamble_found = False

            '==Sprung geht rauf:
            If Dev(GFSK_sample) > Threshold Then

                'Bitspur für die nächsten 4*Ts über eine schleife suchen. (suche immer Ts weit)
                For i = spc To 4 * spc Step spc
                    ' i / spc runs 1 to 4, so the pattern's first character is never compared
                    ' here; the branch already fixed it from the sign of Dev(GFSK_sample).
                    If Dev(GFSK_sample + i) > Threshold Then BitSeq = "1" Else BitSeq = "0"
                    'bit wird mit korrektem bitmuster verglichen
                    If BitSeq = Preamble_string.Substring(i / spc, 1) Then Preamble_bit_found = True Else Preamble_bit_found = False : Exit For
                Next

                'Bitsequenz nochmal für 5 Symbole ab dem 67 Symbol suchen
                If Preamble_bit_found = True Then
                    ' z2 runs spc, 2·spc … 5·spc, so with spc = 4 the samples read lie 268, 272 …
                    ' 284 after the start and are matched to characters 0 to 4.
                    z2 = spc
                    Do While z2 <= 5 * spc

                        ' The sample at 67 symbols is also the first one of this window, so the
                        ' pattern it selects always matches in the first comparison and the other
                        ' four decide.
                        If Dev(GFSK_sample + 67 * spc) > Threshold Then

                            If Dev(GFSK_sample + (66 * spc + z2)) > Threshold Then
                                BitSeq = "1"
                            Else : BitSeq = "0"
                            End If

                            'bit wird mit dem korrekten BitMuster verglichen
                            If BitSeq = Preamble_string.Substring((z2 / spc) - 1, 1) Then
                                Preamble_found = True
                            Else
                                Preamble_found = False
                                Exit Do
                            End If

                        Else

                            If Dev(GFSK_sample + (66 * spc + z2)) > Threshold Then
                                BitSeq = "1"
                            Else : BitSeq = "0"
                            End If

                            If BitSeq = Trailer_string.Substring((z2 / spc) - 1, 1) Then
                                Preamble_found = True
                            Else : Preamble_found = False
                                Exit Do
                            End If

                        End If

                        z2 = z2 + spc
                    Loop

                End If

            Else
                'gleiches Prozedere, Vergleich zunächst mit dem Trailer-Bitmuster
                For i = spc To (4 * spc) Step spc
                    ' Same check for a start at or below zero, against the "01010" pattern.
                    If Dev(GFSK_sample + i) > Threshold Then BitSeq = "1" Else BitSeq = "0"
                    If BitSeq = Trailer_string.Substring(i / spc, 1) Then Preamble_bit_found = True Else Preamble_bit_found = False : Exit For
                Next

                If Preamble_bit_found = True Then

                    z2 = spc
                    Do While z2 <= 5 * spc

                        ' load the next Preamble bits
                        If Dev(GFSK_sample + 67 * spc) > Threshold Then

                            If Dev(GFSK_sample + (66 * spc + z2)) > Threshold Then BitSeq = "1" Else BitSeq = "0"
                            If BitSeq = Preamble_string.Substring((z2 / spc) - 1, 1) Then
                                Preamble_found = True
                            Else : Preamble_found = False
                                Exit Do
                            End If
                        Else

                            If Dev(GFSK_sample + (66 * spc + z2)) > Threshold Then BitSeq = "1" Else BitSeq = "0"
                            If BitSeq = Trailer_string.Substring((z2 / spc) - 1, 1) Then
                                Preamble_found = True
                            Else : Preamble_found = False
                                Exit Do
                            End If

                        End If

                        z2 = z2 + spc
                    Loop
                End If

            End If

            ' calc_ab starts with two slots, so the first two matches fill it without growing and
            ' each later match grows it by one.
            If Preamble_found = True Then

                If Counter = 0 Then

                    calc_ab(Counter) = GFSK_sample
                Else

                    ReDim Preserve calc_ab(Counter)
                    calc_ab(Counter) = GFSK_sample

                End If

                Counter = Counter + 1

            End If

            GFSK_sample = GFSK_sample + 1
        Loop

        'eigentliche Auswahl der Preamble/Trailer-Stellen

        If calc_ab(1) = 0 Then
            ' calc_ab(1) is still 0 when fewer than two starts matched, and then the one-element
            ' array {0} is returned.
            find_ab(0) = 0
            Return find_ab
        Else
            find_ab = calc_ab
            Return find_ab
        End If


    End Function

    ''' <summary>
    ''' Searches Dev for a bit pattern built from the last six characters of Master_BD. It keeps the
    ''' hits that have an alternating five-symbol pattern 38 symbols earlier and returns those
    ''' earlier sample indices. The pattern is the address bits in reversed order, then "001101" or
    ''' "110010" chosen by the last address bit, then "1010" or "0101" chosen by the new last bit. A
    ''' result of {0} means no hit, and runs of consecutive indices are reduced to their first
    ''' member.
    ''' </summary>
    Public Shared Function find_AccessCode(ByVal Dev() As Single, ByVal TI As Double, ByVal Ts As Double, ByVal Master_BD As String) As Integer()
        Dim BD_mit_trennstrichen As String
        Dim BT_adress_hex As String
        Dim BT_adress_full_bin As String
        Dim Threshold As Integer = 0
        Dim spc As Integer = Ts / TI
        Dim Preamble_string As String = "10101"
        Dim Preamble_found As Boolean = False
        Dim Trailer_string As String = "01010"
        Dim Trailer_found As Boolean = False
        Dim BitSeq As String = "2"


        Dim find_ab() As Integer = New Integer(1) {}
        Dim calc_ab() As Integer
        Dim FSKorig As String
        Dim hilfsstring As String
        Dim Bit_Sequenz_FSK As String
        Dim find_FSK_bit_Sequence() As Integer
        BD_mit_trennstrichen = Master_BD
        ' Master_BD must have at least six characters or Substring throws.
        BT_adress_hex = BD_mit_trennstrichen.Substring(BD_mit_trennstrichen.Length - 6)
        BT_adress_full_bin = bt_edr_base.HexStringToBinaryString(BT_adress_hex)

        Dim i As Integer = 1

        ' FSKorig starts with bit 0 and the loop below prepends each later bit, so "1100" becomes
        ' "0011".
        FSKorig = BT_adress_full_bin.Substring(0, 1)
        Bit_Sequenz_FSK = ""
        hilfsstring = ""

        ReDim find_FSK_bit_Sequence(0)
        ReDim calc_ab(0)

        'Bringt Address oder Lap into the right order
        While i < BT_adress_full_bin.Length
            FSKorig = BT_adress_full_bin.Substring(i, 1) + FSKorig
            i = i + 1
        End While

        ' The two appends give a fixed tail: reversed bits ending in 0 end up followed by
        ' "0011010101", and those ending in 1 by "1100101010".
        If FSKorig.Substring(FSKorig.Length - 1, 1) = "0" Then


            Bit_Sequenz_FSK = FSKorig + "001101"
        ElseIf FSKorig.Substring(FSKorig.Length - 1, 1) = "1" Then

            Bit_Sequenz_FSK = FSKorig + "110010"

        End If

        If Bit_Sequenz_FSK.Substring(Bit_Sequenz_FSK.Length - 1, 1) = "0" Then

            hilfsstring = Bit_Sequenz_FSK + "1010"
        ElseIf Bit_Sequenz_FSK.Substring(Bit_Sequenz_FSK.Length - 1, 1) = "1" Then

            hilfsstring = Bit_Sequenz_FSK + "0101"
        End If

        ' Receives every sample index where the string matches Dev symbol by symbol, or {0} if
        ' there is none.
        find_FSK_bit_Sequence = find_bin_sequence_in_FSK(hilfsstring, Dev, TI, Ts)

        ' A first entry of 0 is read as no match. find_ab then keeps its two zero slots, and the
        ' loop at the end reduces them to {0}.
        If find_FSK_bit_Sequence(0) = 0 Then

            calc_ab(0) = 0
        Else

            Dim Counter As Integer = 0

            For FSKpos As Integer = 0 To find_FSK_bit_Sequence.Length - 1

                ' Indices below 4 are rejected, which also keeps eins from going negative.
                Dim eins As Integer = find_FSK_bit_Sequence(FSKpos) - (38 * spc)

                'eins bezeichnet die Stelle 38 Symbole vor der gefundenen Sequenz, dort wird nach der Preamble geschaut
                If (eins < 4) Then

                    Preamble_found = False

                ElseIf Dev(eins) > Threshold Then

                    ' Reads five samples spc apart, and (i - eins) / spc runs 0 to 4, so all five
                    ' characters are compared; the first always matches the sign that chose the
                    ' branch.
                    For i = eins To eins + (4 * spc) Step spc

                        If Dev(i) > Threshold Then
                            BitSeq = "1"
                        Else
                            BitSeq = "0"
                        End If

                        If BitSeq = Preamble_string.Substring(((i - eins) / spc), 1) Then
                            Preamble_found = True
                        Else
                            Preamble_found = False
                            Exit For
                        End If
                    Next

                Else

                    For i = eins To eins + (4 * spc) Step spc
                        If Dev(i) > Threshold Then
                            BitSeq = "1"
                        Else
                            BitSeq = "0"
                        End If

                        If BitSeq = Trailer_string.Substring(((i - eins) / spc), 1) Then
                            Preamble_found = True
                        Else
                            Preamble_found = False
                            Exit For
                        End If
                    Next

                End If

                ' find_ab was created with two slots, and the first ReDim Preserve here shrinks it
                ' to one, so the leftover zeros vanish once any hit passes.
                If Preamble_found = True Then

                    ReDim Preserve find_ab(Counter)
                    find_ab(Counter) = find_FSK_bit_Sequence(FSKpos) - (38 * spc)
                    Counter = Counter + 1

                End If

            Next

        End If

        Dim Count As Integer

        'Direkt aufeinanderfolgende Fundstellen werden nur einmal übernommen
        Count = 0
        ' Each entry is compared with the raw previous entry, not the last one kept, so {1000,
        ' 1001, 1002, 2000} yields {1000, 2000}.
        For i = 0 To find_ab.Length - 1 Step 1

            If i > 0 Then

                If find_ab(i) > find_ab(i - 1) + 1 Then

                    ReDim Preserve calc_ab(Count)
                    calc_ab(Count) = find_ab(i)
                    Count = Count + 1

                End If

            Else

                ReDim Preserve calc_ab(Count)
                calc_ab(Count) = find_ab(i)
                Count = Count + 1

            End If

        Next

        Return calc_ab

    End Function

    ''' <summary>
    ''' Returns True only when ten consecutive symbol-spaced phase steps after pskstart each lie
    ''' strictly within tolerance of the ±3π/4 pattern in sollwert_bits. Steps are folded into (-π,
    ''' π) before comparing. Example: a step of 2.2 rad against 3π/4 ≈ 2.356 with tolerance 0.3
    ''' differs by -0.156 and passes.
    ''' </summary>
    Public Shared Function find_Sync_Sequence(ByVal Rad() As Single, ByVal pskstart As Integer, ByVal tolerance As Single, ByVal TI As Double, ByVal Ts As Double) As Boolean

        Dim k As Integer
        Dim i As Integer = 0
        Dim spc As Double = Ts / TI
        Dim Rad_increase As Single
        Dim SyncSeq_mit_minus As Boolean = False
        Dim sollwert_bits() As Double = {2.356194490192345, -2.356194490192345, 2.356194490192345, -2.356194490192345, _
                                    2.356194490192345, -2.356194490192345, -2.356194490192345, 2.356194490192345, _
                                    2.356194490192345, 2.356194490192345}

        SyncSeq_mit_minus = False
        ' k is an Integer, so pskstart + spc is rounded. The loop makes ten steps, from one to ten
        ' symbols after pskstart, one per entry of sollwert_bits.
        k = pskstart + spc
        Do While k <= pskstart + (spc * 10)
            Rad_increase = (Rad(k) - Rad(k - spc))
            If Rad_increase >= 1 * Math.PI Then
                Rad_increase = Rad_increase - (2 * Math.PI)
            ElseIf Rad_increase <= -1 * Math.PI Then
                Rad_increase = Rad_increase + (2 * Math.PI)
            End If

            ' A difference of exactly ±tolerance also fails.
            If Rad_increase - sollwert_bits(i) <= -tolerance Or Rad_increase - sollwert_bits(i) >= tolerance Then
                SyncSeq_mit_minus = False
                Exit Do
            End If

            i = i + 1
            ' Set after each passing step, so True survives only if the tenth step also passes.
            SyncSeq_mit_minus = True
            k = k + spc
        Loop


        Return SyncSeq_mit_minus
    End Function


    ''' <summary>
    ''' Slices Dev at FSK_start and every spc samples after it, Length symbols in all: 1 for values
    ''' at or above zero, 0 below. The search methods need Dev above zero for a 1, but here an exact
    ''' zero reads as 1.
    ''' </summary>
    Public Shared Function get_FSK_binary_Code(ByVal Dev() As Single, ByVal FSK_start As Integer, ByVal Length As Integer, ByVal TI As Double, ByVal Ts As Double) As String

        Dim spc As Double = Ts / TI
        Dim threshold As Integer = 0
        Dim k As Integer = FSK_start
        ' Seeded with one character that the final Substring removes, so Length 0 returns an empty
        ' string instead of failing.
        Dim BinCode As String = "0"


        Do Until k > FSK_start + ((Length - 1) * spc)

            If Dev(k) >= threshold Then

                BinCode = BinCode + "1"
            Else

                BinCode = BinCode + "0"
            End If

            k = k + spc


        Loop
        get_FSK_binary_Code = BinCode.Substring(1, BinCode.Length - 1)

    End Function

    ''' <summary>
    ''' Decodes phase steps between symbols, from one symbol after pskstart up to 126 symbols before
    ''' the end of Packet_Type's length. Each step gives two bits for pi/4-DQPSK types and three for
    ''' 8DPSK types. Each step is folded into (-π, π) and mapped by sector, and boundary values go
    ''' to the first listed sector. Unlisted packet types leave length 0 and modulation empty, so
    ''' the result is empty.
    ''' </summary>
    Public Shared Function get_PSK_binary_Code _
                                    (ByVal Rad As Single(), ByVal pskstart As Integer, ByVal TI As Double, ByVal Ts As Double, ByVal Packet_Type As bt_edr_base.PacketType) As String

        Dim length As Integer
        Dim modulation As String = ""

        Dim k As Integer

        Dim spc As Double
        Dim PSK_Rad_difference As Single
        Dim bincode As String = "0"

        spc = Ts / TI


        Select Case Packet_Type

            Case bt_edr_base.PacketType.TWO_DH1

                ' length is in samples and rounded to an Integer; for spc = 4 it is 1452.
                length = spc * 363
                modulation = "pi/4-DQPSK"


            Case bt_edr_base.PacketType.THREE_DH1

                length = spc * 365.66666666666663
                ' The padded text must match the comparisons below character for character,
                ' trailing spaces included.
                modulation = "8DPSK     "


            Case bt_edr_base.PacketType.TWO_DH3

                length = spc * 1615
                modulation = "pi/4-DQPSK"


            Case bt_edr_base.PacketType.THREE_DH3

                length = spc * 1621.6666666666667
                modulation = "8DPSK     "


            Case bt_edr_base.PacketType.TWO_DH5

                length = spc * 2863
                modulation = "pi/4-DQPSK"


            Case bt_edr_base.PacketType.THREE_DH5

                length = spc * 2867.6666666666665
                modulation = "8DPSK     "

        End Select


        k = pskstart + spc
        ' Example for TWO_DH1 with spc = 4: k runs from pskstart + 4 to pskstart + 948, giving 237
        ' steps and 474 bits.
        Do While k <= (pskstart + length) - (126 * spc)

            PSK_Rad_difference = Rad(k) - Rad((k - spc))

            If PSK_Rad_difference >= 1 * Math.PI Then
                PSK_Rad_difference = PSK_Rad_difference - (2 * Math.PI)
            ElseIf PSK_Rad_difference <= -1 * Math.PI Then
                PSK_Rad_difference = PSK_Rad_difference + (2 * Math.PI)
            End If

            If modulation = "pi/4-DQPSK" Then
                ' Quadrants: 0..π/2 gives 00, -π/2..0 gives 10, π/2..π gives 01 and -π..-π/2 gives
                ' 11, so a step of 2.4 rad gives 01.
                If PSK_Rad_difference >= 0 And PSK_Rad_difference <= (1 / 2 * Math.PI) Then
                    bincode = bincode + "0"
                    bincode = bincode + "0"
                ElseIf PSK_Rad_difference >= -1 / 2 * Math.PI And PSK_Rad_difference <= 0 Then
                    bincode = bincode + "1"
                    bincode = bincode + "0"
                ElseIf PSK_Rad_difference >= 1 / 2 * Math.PI And PSK_Rad_difference <= 1 * Math.PI Then
                    bincode = bincode + "0"
                    bincode = bincode + "1"
                ElseIf PSK_Rad_difference >= -1 * Math.PI And PSK_Rad_difference <= -(1 / 2 * Math.PI) Then
                    bincode = bincode + "1"
                    bincode = bincode + "1"
                End If

            ElseIf modulation = "8DPSK     " Then

                ' Eight sectors of width π/4 are centred on multiples of π/4. A step of 1.6 rad
                ' lies between 3π/8 ≈ 1.18 and 5π/8 ≈ 1.96 and gives 011, and a step near ±π gives
                ' 110.
                If PSK_Rad_difference >= -(1 / 8 * Math.PI) And PSK_Rad_difference <= (1 / 8 * Math.PI) Then
                    bincode = bincode + "0"
                    bincode = bincode + "0"
                    bincode = bincode + "0"
                ElseIf PSK_Rad_difference >= (1 / 8 * Math.PI) And PSK_Rad_difference <= (3 / 8 * Math.PI) Then
                    bincode = bincode + "0"
                    bincode = bincode + "0"
                    bincode = bincode + "1"
                ElseIf PSK_Rad_difference >= (3 / 8 * Math.PI) And PSK_Rad_difference <= (5 / 8 * Math.PI) Then
                    bincode = bincode + "0"
                    bincode = bincode + "1"
                    bincode = bincode + "1"
                ElseIf PSK_Rad_difference >= (5 / 8 * Math.PI) And PSK_Rad_difference <= (7 / 8 * Math.PI) Then
                    bincode = bincode + "0"
                    bincode = bincode + "1"
                    bincode = bincode + "0"
                ElseIf PSK_Rad_difference >= (7 / 8 * Math.PI) And PSK_Rad_difference <= (9 / 8 * Math.PI) Then
                    bincode = bincode + "1"
                    bincode = bincode + "1"
                    bincode = bincode + "0"
                ElseIf PSK_Rad_difference >= -(9 / 8 * Math.PI) And PSK_Rad_difference <= -(7 / 8 * Math.PI) Then
                    bincode = bincode + "1"
                    bincode = bincode + "1"
                    bincode = bincode + "0"
                ElseIf PSK_Rad_difference >= -(7 / 8 * Math.PI) And PSK_Rad_difference <= -(5 / 8 * Math.PI) Then
                    bincode = bincode + "1"
                    bincode = bincode + "1"
                    bincode = bincode + "1"
                ElseIf PSK_Rad_difference >= -(5 / 8 * Math.PI) And PSK_Rad_difference <= -(3 / 8 * Math.PI) Then
                    bincode = bincode + "1"
                    bincode = bincode + "0"
                    bincode = bincode + "1"
                ElseIf PSK_Rad_difference >= -(3 / 8 * Math.PI) And PSK_Rad_difference <= -(1 / 8 * Math.PI) Then
                    bincode = bincode + "1"
                    bincode = bincode + "0"
                    bincode = bincode + "0"
                End If
            End If

            k = k + spc
        Loop

        get_PSK_binary_Code = bincode.Substring(1, bincode.Length - 1)

    End Function

    ''' <summary>
    ''' Scans from 400 samples before Burst_start toward it and stops at the first sample whose
    ''' amplitude reaches half of A(Burst_start). The result is the distance from there to
    ''' Burst_start, divided by 4. Example: Burst_start = 1000 with the first such sample at 880
    ''' gives (1000 - 880) / 4 = 30. Burst_start must be at least 400.
    ''' </summary>
    Public Shared Function get_unmodulated_part_length _
                                        (ByVal A() As Single, ByVal Burst_start As Integer, ByVal TI As Double, ByVal Ts As Double) As Single
        Dim n As Integer

        Dim max_A As Double = 0
        Dim min_A As Double = 9

        For n = 0 To A.Length - 2 Step 1

            max_A = Math.Max(A(n), max_A)
            min_A = Math.Min(A(n), min_A)

        Next


        Dim k As Integer

        ' With non-negative amplitudes, as IQ_Analyze produces, A(Burst_start) always meets half
        ' of itself. The loop therefore ends at Burst_start at the latest, and the result is 0 or
        ' more.
        For k = Burst_start - 400 To Burst_start Step 1
            If A(k) >= A(Burst_start) * 0.5 Then
                Exit For
            Else

                If k = A.Length - 1 Then
                    k = Burst_start
                    Exit For
                End If
            End If
        Next

        get_unmodulated_part_length = (Burst_start - k) / 4

    End Function


    ''' <summary>
    ''' Returns every start sample i at which Dev, sliced every spc samples (1 above zero), spells
    ''' Bin from its first character; a mismatch ends the check for that start at once. Starts run
    ''' from 0 while i ≤ Dev.Length - 126·spc, so Bin must be at most 126 symbols for the reads to
    ''' stay in range. Neighbouring starts inside one symbol can match together, so hits can come in
    ''' runs. With no hit the result is {0}, the same as a hit at sample 0.
    ''' </summary>
    Public Shared Function find_bin_sequence_in_FSK(ByVal Bin As String, ByVal Dev() As Single, ByVal TI As Double, ByVal Ts As Double) As Integer()
        Dim spc As Double = Ts / TI
        Dim Threshold As Integer = 0
        Dim find_bin_seq() As Integer = New Integer(0) {}
        Dim bin_string_found As Boolean
        Dim spc_count As Integer
        Dim counter As Integer
        Dim BitSeq As String = "2"
        Dim lengthOfFSKSeq As Integer = 126
        Dim i As Integer
        Dim k As Integer

        counter = 0
        i = 0
        Do While i <= Dev.Length - (lengthOfFSKSeq * spc)

            bin_string_found = False
            spc_count = 0

            k = 0
            ' k grows by spc per symbol and spc_count indexes the character being matched; an
            ' empty Bin skips this loop and counts as no match.
            Do While k < Bin.Length * spc

                If Dev(i + k) > Threshold Then
                    BitSeq = "1"
                Else
                    BitSeq = "0"
                End If

                If BitSeq = Bin.Substring(spc_count, 1) Then
                    bin_string_found = True
                Else
                    bin_string_found = False
                    Exit Do
                End If

                spc_count = spc_count + 1
                k = k + spc
            Loop

            If bin_string_found = True Then


                ' The array starts with one slot, so the first hit uses it and each later hit
                ' grows it by one.
                If counter = 0 Then
                    find_bin_seq(counter) = i
                    counter = counter + 1

                Else

                    ReDim Preserve find_bin_seq(counter)

                    find_bin_seq(counter) = i

                    counter = counter + 1


                End If
            End If

            i = i + 1
        Loop

        If find_bin_seq(0) = 0 Then
            find_bin_seq(0) = 0
        End If


        Return find_bin_seq


    End Function

    ''' <summary>
    ''' Returns the sample indices where the symbol-spaced phase steps of Rad follow the steps that
    ''' Bin encodes for Packet_Type. Bin is first turned into ideal steps, two bits per step for
    ''' pi/4-DQPSK types and three for 8DPSK types. Each start is then checked step by step within
    ''' Tolerance, which is π/4 or π/8. Each reported index is the sample one symbol before the
    ''' first compared step, and no hit gives {0}. Unlisted packet types keep the DQPSK defaults
    ''' with LetzterSampleFsk = 0.
    ''' </summary>
    Public Shared Function find_bin_sequence_in_PSK _
                                (ByVal Rad() As Single, ByVal Bin As String, ByVal Packet_Type As bt_edr_base.PacketType, ByVal TI As Double, ByVal Ts As Double) As Integer()
        Dim spc As Double = Ts / TI
        Dim bin_string_found As Boolean
        Dim counter As Integer
        Dim length_pi4 As Integer
        Dim modulation As String = "pi/4-DQPSK"
        Dim Tolerance As Single = Math.PI / 4
        Dim phase_diff() As Single
        Dim LetzterSampleFsk As Integer
        Dim find_bin_seq() As Integer = {0}
        Dim i As Integer
        Dim k As Integer


        Select Case Packet_Type

            Case bt_edr_base.PacketType.TWO_DH1

                LetzterSampleFsk = spc * 371

                length_pi4 = (((LetzterSampleFsk / spc) - (126)) * 2)

                modulation = "pi/4-DQPSK"
                Tolerance = Math.PI / 4

            Case bt_edr_base.PacketType.THREE_DH1

                LetzterSampleFsk = spc * 371

                length_pi4 = (((LetzterSampleFsk / spc) - (126)) * 3)

                modulation = "8DPSK     "
                Tolerance = Math.PI / 8

            Case bt_edr_base.PacketType.TWO_DH3

                LetzterSampleFsk = spc * 1623

                length_pi4 = (((LetzterSampleFsk / spc) - (126)) * 2)

                modulation = "pi/4-DQPSK"
                Tolerance = Math.PI / 4

            Case bt_edr_base.PacketType.THREE_DH3

                LetzterSampleFsk = spc * 1622

                length_pi4 = (((LetzterSampleFsk / spc) - (126)) * 3)

                modulation = "8DPSK     "
                Tolerance = Math.PI / 8

            Case bt_edr_base.PacketType.TWO_DH5

                LetzterSampleFsk = spc * 2871

                length_pi4 = (((LetzterSampleFsk / spc) - (126)) * 2)

                modulation = "pi/4-DQPSK"
                Tolerance = Math.PI / 4

            Case bt_edr_base.PacketType.THREE_DH5

                LetzterSampleFsk = spc * 2873

                length_pi4 = (((LetzterSampleFsk / spc) - (126)) * 3)

                modulation = "8DPSK     "
                Tolerance = Math.PI / 8

        End Select

        ReDim phase_diff(0)

        If modulation = "pi/4-DQPSK" Then


            counter = 0
            ' Bits are taken in pairs (y - 1, y): 00 gives +π/4, 10 gives -π/4, 01 gives +3π/4 and
            ' 11 gives -3π/4, the same quadrants get_PSK_binary_Code decodes. Bin must have even
            ' length here, since an odd length brings y to Bin.Length and Substring throws.
            For y = 1 To Bin.Length Step 2
                If Bin.Substring(y, 1) = "0" Then
                    If Bin.Substring(y - 1, 1) = "0" Then
                        ' phase_diff starts with one slot, so counter 0 writes it directly and
                        ' each later entry grows it by one.
                        If counter = 0 Then
                            phase_diff(counter) = +(1 / 4) * Math.PI
                        Else
                            ReDim Preserve phase_diff(counter)
                            phase_diff(counter) = +(1 / 4) * Math.PI
                        End If
                    Else
                        If counter = 0 Then
                            phase_diff(counter) = -(1 / 4) * Math.PI
                        Else
                            ReDim Preserve phase_diff(counter)
                            phase_diff(counter) = -(1 / 4) * Math.PI
                        End If
                    End If
                Else
                    If Bin.Substring(y - 1, 1) = "0" Then
                        If counter = 0 Then
                            phase_diff(counter) = +(3 / 4) * Math.PI
                        Else
                            ReDim Preserve phase_diff(counter)
                            phase_diff(counter) = +(3 / 4) * Math.PI
                        End If
                    Else
                        If counter = 0 Then
                            phase_diff(counter) = -(3 / 4) * Math.PI
                        Else
                            ReDim Preserve phase_diff(counter)
                            phase_diff(counter) = -(3 / 4) * Math.PI
                        End If
                    End If
                End If
                counter = counter + 1
            Next


        ElseIf modulation = "8DPSK     " Then


            counter = 0
            ' Triplets in written order: 000 = 0, 001 = π/4, 011 = π/2, 010 = 3π/4, 110 = π, 111
            ' = -3π/4, 101 = -π/2 and 100 = -π/4, matching get_PSK_binary_Code. The half turn is
            ' +π, where the search below folds a measured half turn.
            For y = 2 To Bin.Length Step 3
                If Bin.Substring(y, 1) = "0" Then
                    If Bin.Substring(y - 1, 1) = "0" Then
                        If Bin.Substring(y - 2, 1) = "0" Then
                            If counter = 0 Then
                                phase_diff(counter) = +(0 / 8) * Math.PI
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = +(0 / 8) * Math.PI
                            End If
                        Else
                            If counter = 0 Then
                                phase_diff(counter) = -(1 / 4) * Math.PI
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = -(1 / 4) * Math.PI
                            End If
                        End If
                    Else
                        If Bin.Substring(y - 2, 1) = "0" Then
                            If counter = 0 Then
                                phase_diff(counter) = +(3 / 4) * Math.PI
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = +(3 / 4) * Math.PI
                            End If
                        Else
                            If counter = 0 Then
                                phase_diff(counter) = +(1 * Math.PI)
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = +(1 * Math.PI)
                            End If
                        End If
                    End If
                Else
                    If Bin.Substring(y - 1, 1) = "0" Then
                        If Bin.Substring(y - 2, 1) = "0" Then
                            If counter = 0 Then
                                phase_diff(counter) = +(1 / 4) * Math.PI
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = +(1 / 4) * Math.PI
                            End If
                        Else
                            If counter = 0 Then
                                phase_diff(counter) = -(2 / 4) * Math.PI
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = -(2 / 4) * Math.PI
                            End If
                        End If
                    Else
                        If Bin.Substring(y - 2, 1) = "0" Then
                            If counter = 0 Then
                                phase_diff(counter) = +(2 / 4) * Math.PI
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = +(2 / 4) * Math.PI
                            End If
                        Else
                            If counter = 0 Then
                                phase_diff(counter) = -(3 / 4) * Math.PI
                            Else
                                ReDim Preserve phase_diff(counter)
                                phase_diff(counter) = -(3 / 4) * Math.PI
                            End If
                        End If
                    End If
                End If
                counter = counter + 1
            Next

        End If

        bin_string_found = False
        counter = 0

        ' Each start i compares the step from the symbol before it, so i starts one symbol in and
        ' the match is reported at that earlier symbol (i - spc).
        i = spc
        ' Starts stop LetzterSampleFsk - 131·spc samples before the end of Rad; for TWO_DH1 with
        ' spc = 4 that is 1484 - 524 = 960 samples.
        Do While i <= Rad.Length - (LetzterSampleFsk - (131 * spc))

            Dim diff_index As Integer = 0

            k = 0
            Do While k < phase_diff.Length * spc

                Dim phase_diff_i As Single = Rad(i + k) - Rad(i + k - spc)

                If modulation = "pi/4-DQPSK" Then
                    If phase_diff_i >= Math.PI Then
                        phase_diff_i = phase_diff_i - (2 * Math.PI)
                    ElseIf phase_diff_i <= -1 * Math.PI Then
                        phase_diff_i = phase_diff_i + (2 * Math.PI)
                    End If
                ElseIf modulation = "8DPSK     " Then
                    ' Example: a measured -3.05 rad is at most -π + π/8 ≈ -2.75, so it becomes
                    ' 3.23, which is 0.09 from π and passes the π/8 test.
                    If phase_diff_i >= Math.PI + Tolerance Then
                        phase_diff_i = phase_diff_i - (2 * Math.PI)
                    ElseIf phase_diff_i <= -1 * Math.PI + Tolerance Then
                        phase_diff_i = phase_diff_i + (2 * Math.PI)
                    End If
                End If

                ' The test is strict, so a step exactly Tolerance off fails. Ideal steps lie
                ' 2·Tolerance apart, so a measured step never fits two of them.
                If phase_diff_i - phase_diff(diff_index) <= -Tolerance Or phase_diff_i - phase_diff(diff_index) >= Tolerance Then
                    bin_string_found = False
                    Exit Do
                End If

                diff_index = diff_index + 1
                bin_string_found = True
                k = k + spc
            Loop
            If bin_string_found = True Then

                If counter = 0 Then
                    find_bin_seq(counter) = i - spc
                    counter = counter + 1
                Else
                    ReDim Preserve find_bin_seq(counter)

                    find_bin_seq(counter) = i - spc
                    counter = counter + 1

                End If

            End If

            i = i + 1
        Loop

        Return find_bin_seq

    End Function

    ''' <summary>
    ''' Returns the indices where Bin1 and Bin2 differ, walking Bin1's length, so Bin2 must be at
    ''' least as long. Example: "1010" against "1001" gives {2, 3}. Equal strings give {0}, the same
    ''' as a single difference at index 0.
    ''' </summary>
    Public Shared Function compare_2_bit_sequences(ByVal Bin1 As String, ByVal Bin2 As String) As Integer()
        Dim i As Integer
        Dim diff_positions() As Integer = {0}
        Dim counter As Integer = 0

        counter = 0
        For i = 0 To Bin1.Length - 1 Step 1
            If Bin1.Substring(i, 1) = Bin2.Substring(i, 1) Then

            Else


                If counter = 0 Then
                    diff_positions(counter) = i

                    counter = counter + 1
                Else

                    ReDim Preserve diff_positions(counter)
                    diff_positions(counter) = i

                    counter = counter + 1

                End If

            End If
        Next

        Return diff_positions

    End Function

    ''' <summary>
    ''' Builds Length bits by repeating the fixed bit string in WholeSequence and cutting the last
    ''' copy short; Length 0 returns an empty string. A Length of twice the sequence length plus 5
    ''' gives two full copies followed by its first 5 bits.
    ''' </summary>
    Public Shared Function get_PRBS9(ByVal Length As Integer) As String

        Dim WholeSequence As String = "1111111110000011110111110001011100110010000010010100111011010001111001111100110" _
                                  & "1100010101001000111000110110101011100010011000100010000000010000100011000010011100" _
                                  & "1010101100001101111010011011100100010100001010110100111111011001001001011011111100" _
                                  & "1001101010011001100000001100011001010001101001011111110100010110001110101100101100" _
                                  & "1111000111110111010000011010110110111011000001011010111110101010100000010100101011" _
                                  & "110010111011100000011100111010010011110101110101000100100001100111000010111101101" _
                                  & "10011010000111011110000"
        Dim returnstring As String = ""
        Dim LeftLength As Integer
        Dim Fertig As Boolean

        LeftLength = Length
        Fertig = False

        While Fertig = False

            If LeftLength >= WholeSequence.Length Then

                returnstring = returnstring + WholeSequence
                LeftLength = LeftLength - WholeSequence.Length
            Else

                returnstring = returnstring + WholeSequence.Substring(0, LeftLength)
                LeftLength = 0
                Fertig = True
            End If

        End While


        get_PRBS9 = returnstring

    End Function
    ''' <summary>
    ''' Fill out an array with 0 and 1 as PRBS9(Pseudo Random Bit Sequence of 9 bits)
    ''' </summary>
    ''' <param name="Length">Length of the sequence to be filed in bit</param>
    ''' <returns>String containing the PRBS9 bit sequence</returns>
    Public Shared Function encode_PRBS9(ByVal Length As Integer) As String
        ' Generates Length bits from a nine-stage register that starts all "1". Each step outputs
        ' stage 0, shifts the stages down and feeds in the output XOR the old stage 5. So bit j +
        ' 9 equals bit j XOR bit j + 5: the first nine bits are 1, and the tenth is 1 XOR 1 = 0.
        Dim PRBS9array As String = ""
        Dim PRBS9arraytemp(9) As String

        For i = 0 To 8
            PRBS9arraytemp(i) = "1"
        Next

        For j = 0 To Length - 1
            PRBS9array = PRBS9array + PRBS9arraytemp(0)
            PRBS9arraytemp(0) = PRBS9arraytemp(1)
            PRBS9arraytemp(1) = PRBS9arraytemp(2)
            PRBS9arraytemp(2) = PRBS9arraytemp(3)
            PRBS9arraytemp(3) = PRBS9arraytemp(4)
            PRBS9arraytemp(4) = PRBS9arraytemp(5)
            PRBS9arraytemp(5) = PRBS9arraytemp(6)
            PRBS9arraytemp(6) = PRBS9arraytemp(7)
            PRBS9arraytemp(7) = PRBS9arraytemp(8)
            ' PRBS9array.Substring(j, 1) is the bit appended at the top of this pass, the old
            ' stage 0.
            PRBS9arraytemp(8) = XXor(PRBS9array.Substring(j, 1), PRBS9arraytemp(4))
        Next

        Return PRBS9array


    End Function

    ''' <summary>
    ''' Returns "1" when exactly one argument is "1"; any other text counts as 0, so XXor("1", "x")
    ''' is "1".
    ''' </summary>
    Public Shared Function XXor(ByVal in_a As String, ByVal in_b As String) As String


        If in_a = "1" Then
            If in_b = "1" Then
                XXor = "0"
            Else
                XXor = "1"
            End If
        Else
            If in_b = "1" Then
                XXor = "1"
            Else
                XXor = "0"
            End If

        End If


    End Function

    ''' <summary>
    ''' Reads the sign of Dev at 81, 84, 87 and 90 symbols after AcCode_start, with 1 at or above
    ''' zero. Each read is prepended, so the first ends up rightmost: reads 0, 0, 1, 0 in time order
    ''' build "0100", which gives TWO_DH1. A string not listed falls out of the Select without a
    ''' Return, and the function then yields the default value of bt_edr_base.PacketType.
    ''' </summary>
    Public Shared Function get_packet_type(ByVal AcCode_start As Integer, ByVal Dev() As Single, ByVal TI As Double, ByVal Ts As Double) As bt_edr_base.PacketType
        Dim spc As Double = Ts / TI
        Dim Threshold As Integer = 0
        Dim i As Integer
        Dim string1 As String = ""

        ' i is an Integer, so each position is rounded when spc is fractional.
        i = AcCode_start + (81 * spc)
        Do While i <= AcCode_start + (90 * spc)

            If Dev(i) >= Threshold Then
                string1 = "1" + string1
            Else : string1 = "0" + string1

            End If

            i = i + (spc * 3)
        Loop


        Select Case string1

            Case "0100"
                Return bt_edr_base.PacketType.TWO_DH1

            Case "1000"
                Return bt_edr_base.PacketType.THREE_DH1

            Case "1010"
                Return bt_edr_base.PacketType.TWO_DH3

            Case "1011"
                Return bt_edr_base.PacketType.THREE_DH3

            Case "1110"
                Return bt_edr_base.PacketType.TWO_DH5

            Case "1111"
                Return bt_edr_base.PacketType.THREE_DH5

            Case "0000"
                Return bt_edr_base.PacketType.NULL

        End Select


    End Function


    ''' <summary>
    ''' Averages Dev over bits that sit inside a run of three equal bits, separately for 0 and 1,
    ''' and returns the midpoint of the two means. Bit i is read at Dev(Burst_start + i). Example:
    ''' means of -150 and +170 give an offset of 10. Without any run of three zeros, or of three
    ''' ones, that count stays 0, its mean becomes 0 / 0 = NaN, and so does the result.
    ''' </summary>
    Public Shared Function get_initial_frequency_error _
                                        (ByVal Dev() As Single, ByVal BinFSK As String, ByVal Burst_start As Integer) As Double
        Dim dcount1 As Integer = 0
        Dim dcount0 As Integer = 0
        Dim omega_0_FSK As Double = 0
        Dim omega_1_FSK As Double = 0
        Dim omega_Offset As Double

        ' The first and last bits are skipped because each lacks a neighbour on one side.
        For i = 1 To BinFSK.Length - 2 Step 1

            If BinFSK.Substring(i, 1) = "0" Then

                If BinFSK.Substring(i - 1, 1) = "0" And BinFSK.Substring(i + 1, 1) = "0" Then

                    omega_0_FSK = omega_0_FSK + Dev(Burst_start + i)
                    dcount0 = dcount0 + 1
                End If
            ElseIf BinFSK.Substring(i, 1) = "1" Then

                If BinFSK.Substring(i - 1, 1) = "1" And BinFSK.Substring(i + 1, 1) = "1" Then

                    omega_1_FSK = omega_1_FSK + Dev(Burst_start + i)
                    dcount1 = dcount1 + 1
                End If
            End If


        Next

        omega_0_FSK = omega_0_FSK / dcount0
        omega_1_FSK = omega_1_FSK / dcount1

        omega_Offset = (omega_0_FSK + omega_1_FSK) / 2

        get_initial_frequency_error = omega_Offset

    End Function

    ''' <summary>
    ''' Subtracts omega_i from every Dev value into the caller's Corrected_Dev, then rebuilds a
    ''' phase track anchored at Rad as the phase of sample 40809. Walking backwards, each phase is
    ''' the next one minus the corrected step converted back to radians (×2π·TI), plus Rad_Dev_pi;
    ''' this inverts IQ_Analyze's step. With omega_i = 0 and Rad equal to IQ_Analyze's last angle,
    ''' the original angles return up to Single rounding. A nonzero omega_i removes omega_i·2π·TI
    ''' from every step. Returns a new 40810-element array.
    ''' </summary>
    Public Shared Function corrected_Phase_and_Deviation _
                (ByVal Dev() As Single, ByVal Corrected_Dev() As Single, ByVal Rad_Dev_pi() As Single, ByVal Rad As Single, ByVal omega_i As Double, ByVal TI As Double) As Single()

        Dim Rad_corrected() As Single
        Dim k As Integer
        Dim diff_Phase() As Single


        ReDim Rad_corrected(40809)
        ReDim diff_Phase(40808)

        For k = 0 To Rad_corrected.Length - 2

            ' Corrected_Dev needs at least 40809 elements; it is written here and read again
            ' below.
            Corrected_Dev(k) = Dev(k) - omega_i
        Next

        Rad_corrected(40809) = Rad
        ' Runs backwards because each phase depends on the one after it.
        For k = 40808 To 0 Step -1
            diff_Phase(k) = (Corrected_Dev(k) * (2 * Math.PI * TI))
            Rad_corrected(k) = Rad_corrected(k + 1) - diff_Phase(k) + Rad_Dev_pi(k)
        Next

        Return Rad_corrected


    End Function

    ''' <summary>
    ''' Returns the phase change over one symbol, Phase(k) - Phase(k - spc), at PSK_start and each
    ''' following symbol, No_of_symbols values in all. The differences are not folded into ±π, which
    ''' suits an unwrapped track such as corrected_Phase_and_Deviation returns. PSK_start must be at
    ''' least spc so that Phase(k - spc) exists.
    ''' </summary>
    Public Shared Function get_sampling_phases _
                                (ByVal Phase() As Single, ByVal PSK_start As Integer, ByVal TI As Double, ByVal Ts As Double, ByVal No_of_symbols As Integer) As Double()

        Dim SamplingPhases(No_of_symbols - 1) As Double
        Dim k As Integer
        Dim spc As Double = Ts / TI

        k = PSK_start
        Do While k < PSK_start + (No_of_symbols * spc)

            SamplingPhases((k - PSK_start) / spc) = Phase(k) - Phase(k - spc)

            k = k + spc
        Loop


        Return SamplingPhases


    End Function


    ''' <summary>
    ''' Replaces each phase from index spc on by the measured symbol step minus the ideal step of
    ''' the sector the folded step falls in, leaving the residual phase error. Example under
    ''' pi/4-DQPSK: a step of 0.9 rad lies in 0..π/2, so the ideal π/4 ≈ 0.785 is removed and
    ''' Phase(k) becomes about 0.115. The caller's array is changed in place and returned, and
    ''' samples below spc are kept. A Modulation other than "pi/4-DQPSK" or the padded "8DPSK     "
    ''' leaves every value unchanged.
    ''' </summary>
    Public Shared Function compensate_with_complex_conjugate _
                                (ByVal Phase() As Single, ByVal TI As Double, ByVal Ts As Double, ByVal Modulation As String) As Single()
        Dim k As Integer
        Dim spc As Double = Ts / TI
        Dim complex_compensate() As Single
        Dim Phase_difference As Single
        ReDim complex_compensate(Phase.Length - 1)

        ' Every correction is computed from the untouched phases first. Adding corrections in this
        ' loop would overwrite Phase(k) before the step at k + spc reads it as its previous phase.
        For k = spc To Phase.Length - 1 Step 1

            Phase_difference = Phase(k) - Phase(k - spc)
            If Phase_difference >= 1 * Math.PI Then

                Phase_difference = Phase_difference - (2 * Math.PI)

            ElseIf Phase_difference <= -1 * Math.PI Then

                Phase_difference = Phase_difference + (2 * Math.PI)
            End If

            If Modulation = "pi/4-DQPSK" Then

                If Phase_difference >= 0 And Phase_difference <= (1 / 2 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) + (1 / 4 * Math.PI))
                ElseIf Phase_difference >= -1 / 2 * Math.PI And Phase_difference <= 0 Then
                    complex_compensate(k) = -Phase(k - spc) + (1 / 4 * Math.PI)

                ElseIf Phase_difference >= 1 / 2 * Math.PI And Phase_difference <= 1 * Math.PI Then
                    complex_compensate(k) = -(Phase(k - spc) + (3 / 4 * Math.PI))
                ElseIf Phase_difference >= -1 * Math.PI And Phase_difference <= -(1 / 2 * Math.PI) Then
                    complex_compensate(k) = -Phase(k - spc) + (3 / 4 * Math.PI)
                End If
            ElseIf Modulation = "8DPSK     " Then

                If Phase_difference >= -(1 / 8 * Math.PI) And Phase_difference <= (1 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) + (0 / 4 * Math.PI))
                ElseIf Phase_difference >= (1 / 8 * Math.PI) And Phase_difference <= (3 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) + (1 / 4 * Math.PI))
                ElseIf Phase_difference >= (3 / 8 * Math.PI) And Phase_difference <= (5 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) + (2 / 4 * Math.PI))
                ElseIf Phase_difference >= (5 / 8 * Math.PI) And Phase_difference <= (7 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) + (3 / 4 * Math.PI))
                ElseIf Phase_difference >= (7 / 8 * Math.PI) And Phase_difference <= (9 / 8 * Math.PI) Then
                    ' Both half-turn sectors use π as the ideal step, matching the single 110 code
                    ' that get_PSK_binary_Code gives them.
                    complex_compensate(k) = -(Phase(k - spc) + (4 / 4 * Math.PI))
                ElseIf Phase_difference >= -(9 / 8 * Math.PI) And Phase_difference <= -(7 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) + (4 / 4 * Math.PI))
                ElseIf Phase_difference >= -(7 / 8 * Math.PI) And Phase_difference <= -(5 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) - (3 / 4 * Math.PI))
                ElseIf Phase_difference >= -(5 / 8 * Math.PI) And Phase_difference <= -(3 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) - (2 / 4 * Math.PI))
                ElseIf Phase_difference >= -(3 / 8 * Math.PI) And Phase_difference <= -(1 / 8 * Math.PI) Then
                    complex_compensate(k) = -(Phase(k - spc) - (1 / 4 * Math.PI))
                End If

            End If

        Next

        For k = spc To Phase.Length - 1 Step 1

            'komplexes Payload
            Phase(k) = Phase(k) + complex_compensate(k)

        Next
        Return Phase
    End Function


End Class
