Imports System.Runtime.InteropServices

Module DeclarationsModule
    Public Const ANALOGMASK As UInt16 = 1
    Public Const COUNT_SIG As UInt16 = 2

    Public Const _ALL_ANALOGS_ As Int16 = 4
    Public header_size As UInt16
    ''' <summary>
    ''' _NORMAL_STATE_ through extra_bits run 0 to 5 with no gaps, so each of the six values is
    ''' distinct and can serve as a selector or array index.
    ''' </summary>
    Public Const _NORMAL_STATE_ As Int16 = 0
    Public Const n_to_a As Int16 = 1
    Public Const change As Int16 = 2
    Public Const level As Int16 = 3
    Public Const invert_nomenclature As Int16 = 4
    Public Const extra_bits As Int16 = 5

    Public Const MAXSIG As Integer = 127
    Public Const MAXDIG As Integer = 256

    ''' <summary>
    ''' Starts False; nothing in this module sets it, so it changes only when other code writes to
    ''' it.
    ''' </summary>
    Public HaveChanged_TcfData As Boolean

    Public Const PROG_INDEX_OFFSET As Integer = 26
    Public Const DPM_ADDR_OFFSET As Integer = 7
    Public Const DCM_PROG_OFFSET As Integer = 9
    Public Const MAXCHAN As Integer = 128
    Public Const SCANNED_CHANNEL_ERR_01 As Integer = 6


    ''' <summary>
    ''' f32k and f32 both hold 2^15 = 32768.0 as Double. They are variables rather than constants,
    ''' so any code can reassign them at run time.
    ''' </summary>
    Public f32k As Double = 2 ^ 15
    Public f32 As Double = 2 ^ 15

    Public Const PSEG_OFFSET = 5760
    Public Const PSEG1_SIZE = 1024
    Public Const PSEG2_SIZE = 1024
    Public Const RECORDER_SIZE = 382
    Public Const SIZELOCK = 15
    Public Const OPTIONAL_CODE_SIZE = 400


    Public Const INVALIDADDRESS = 9

    ''' <summary>
    ''' FAULT_DPM and FREQUENCY_DPM supply the values of BoardProgrammingEnumeration and
    ''' ProgramMode. CDC_DPM and OSCILLATOR_DPM repeat the values of CDCDPM (5) and OSCILLATORDPM
    ''' (&amp;HFF) under other names, so editing one copy leaves the other unchanged.
    ''' </summary>
    Public Const FAULT_DPM As Byte = &H1
    Public Const FREQUENCY_DPM As Byte = &H2
    Public Const CDC_DPM As Byte = &H5
    Public Const OSCILLATOR_DPM As Byte = &HFF

    ''' <summary>
    ''' The values 0, 1, 2 and 4 are distinct. COUNTERFLAG and INDDIGFLAG are single bits, but
    ''' DIGGROUPFLAG is zero, so it cannot be found with a bit test and must be compared for
    ''' equality.
    ''' </summary>
    Public Const DIGGROUPFLAG = 0
    Public Const ANALOGFLAG = 1
    Public Const COUNTERFLAG = 2
    Public Const INDDIGFLAG = 4

    ''' <summary>
    ''' These are the action codes stored in ImpActionList, in the order IENDOFSCAN, IDIGITAL,
    ''' IDUMMY, IVOLTS, IAMPS, IDISPATCH. IDIGITAL and IDUMMY share the value 7, so a lookup by
    ''' value alone cannot tell those two entries apart.
    ''' </summary>
    Public Const IENDOFSCAN = &H0
    Public Const IDIGITAL = &H7
    Public Const IDUMMY = &H7
    Public Const IVOLTS = &H5
    Public Const IAMPS = &H9

    Public Const IDISPATCH = &H91

    ''' <summary>
    ''' IMPEDANCEPSEG, FREQUENCYPSEG and FAULTPSEG are all &amp;HFA00 (64000), and the three *_XSEG
    ''' constants further down are all &amp;H600 (1536). Because each is declared separately,
    ''' changing one does not change the others.
    ''' </summary>
    Public Const IMPEDANCEPSEG = &HFA00
    Public Const IMPSIZEDIFF = 3

    ''' <summary>
    ''' These are the action codes stored in FreqActionList, in the same order as that array:
    ''' FENDOFSCAN, FVOLTS1, FDUMMY, FDIGITAL, FDISPATCH, FHOTDUMMY.
    ''' </summary>
    Public Const FENDOFSCAN = &H0
    Public Const FVOLTS1 = &HF
    Public Const FDUMMY = &HBC
    Public Const FDIGITAL = &HD5

    Public Const FDISPATCH = &HC2
    Public Const FHOTDUMMY = &HE5

    Public Const FREQUENCYPSEG = &HFA00
    Public Const FRQSIZEDIFF = 6

    ''' <summary>
    ''' These decimal codes appear in hex in FltActionList. For example, ALINE is 496, so VOLTS3 =
    ''' 500 (&amp;H1F4), AMPS3 = 504 (&amp;H1F8) and VOLTS3X = 508 (&amp;H1FC), which are the
    ''' entries at indexes 8, 7 and 14 of that array.
    ''' </summary>
    Public Const ENDOFSCAN = 0
    Public Const FREQTEST = 13
    Public Const ZDIGITAL = 68
    Public Const VOLTS1 = 87
    Public Const HOTDUMMY = 181

    Public Const DUMMY = 272
    Public Const DISPATCH = 188
    Public Const VOLTS1X = 203
    Public Const DIGITAL = 297
    Public Const XDIGITAL = 329
    Public Const AMPS1 = 347
    Public Const DCVOLTS = 362
    Public Const PHASE3 = 388
    Public Const ALINE = 496
    ''' <summary>
    ''' Derived from ALINE, so moving ALINE moves these three codes as well, while the hex literals
    ''' in FltActionList stay as they are.
    ''' </summary>
    Public Const VOLTS3 = ALINE + 4
    Public Const AMPS3 = VOLTS3 + 4
    Public Const VOLTS3X = AMPS3 + 4

    Public Const FAULTPSEG = &HFA00
    Public Const FLTSIZEDIFF = 4

    Public Const MAXSTRUCTURE = 64

    ''' <summary>
    ''' Each of 1, 2, 4 and 8 is a separate bit, so the four can be combined with Or in one value
    ''' and tested one at a time with And.
    ''' </summary>
    Public Const FAULT = 1
    Public Const FREQUENCY = 2
    Public Const SECONDARY = 4
    Public Const IMPEDANCE = 8

    Public Const CDCDPM = 5
    Public Const OSCILLATORDPM = &HFF

    Public Const IDS_NO_PRIMARY_PROCESSOR = 262
    Public Const IMPEDANCE_XSEG = &H600
    Public Const FREQUENCY_XSEG = &H600
    Public Const FAULT_XSEG = &H600

    Public Const OLD_BASE_ADR = 9
    Public Const OLD_DATA_PTR = 10
    Public Const DS_INDICATOR = 8
    Public Const BIGGESTDISPX = 12

    Public Const FRE_DSEG_STR = 1
    Public Const IMP_DSEG_STR = 2
    Public Const FLT_DSEG_STR = 3

    Public Const IDS_BOARD1 = "BOARD 1"
    Public Const IDS_BOARD2 = "BOARD 2"
    Public Const IDS_BOARD3 = "BOARD 3"
    Public Const IDS_BOARD4 = "BOARD 4"
    Public Const IDS_BOARD5 = "BOARD 5"

    Public Const IMP_VOLTS = 1
    Public Const FRQ_SVOLTS = 2
    Public Const VOLTS11 = 3
    Public Const VOLTS11X = 33
    Public Const VOLTS31 = 4
    Public Const ANALOG = 1


    Public GlobalPhrase As String
    Public Const INDIVIDUAL_DIGITAL = 4
    Public Const DIGITAL_1 = 0

    Public Const NEW_DATA_PTR = 0


    ''' <summary>
    ''' These are indexes into FltActionList and TriggerText, not action codes. For example,
    ''' _VOLTS1_ = 5 selects FltActionList(5) = &amp;H57 = 87 = VOLTS1 and TriggerText(5) =
    ''' "VOLTS1", and _VOLTS1X_ = 13 selects &amp;HCB = 203 = VOLTS1X and "VOLTS1X".
    ''' </summary>
    Public Const _VOLTS1_ = 5
    Public Const _VOLTS1X_ = 13
    Public Const _VOLTS3_ = 8
    Public Const _VOLTS3X_ = 14
    Public Const _DCVOLTSX_ = 9
    Public Const _AMPS1_ = 4
    Public Const _AMPS3_ = 7

    ''' <summary>
    ''' These are also indexes. Index 3 selects FltActionList(3) = &amp;HB5 = 181 = HOTDUMMY with
    ''' the text "OFF-SAVE ALL", and index 12 selects &amp;H110 = 272 = DUMMY with the text
    ''' "OFF-LOSE B&amp;O".
    ''' </summary>
    Public Const _TRIG_OFF_SAVE_ As Int16 = 3
    Public Const _TRIG_OFF_LOOSE_ As Int16 = 12

    Public trigger_index As UInt16

    ''' <summary>
    ''' Index 0 selects the end-of-scan entry, code 0 and text "END OF SCAN".
    ''' </summary>
    Public Const _HOME_INDEX_ As Int16 = 0

    Public linenum As UInt16
    Public linenum1 As UInt16
    Public freqflag As Boolean
    Public allchannellist_box_index As Int16

    Public Const NOJUMPS = 12
    Public Const sizeOfDigiChnl = 50

    Public dig_index As Int16
    Public allchannellist2_box_index As Integer
    Public Dig_Sig_index As Int16
    Public Small_folder_index As Int16


    ''' <summary>
    ''' Sixteen entries, the same length as FltActionList and TriggerText. Only the array reference
    ''' is module-level, so any code can overwrite the elements.
    ''' </summary>
    Public FltActionCycles() As UShort = New UShort() {24, 0, 50, 13, 63, 109, 0, 239, _
                                                       289, 51, 39, 13, 10, 79, 259, 0}


    Public CyclesOfTime As UShort
    ''' <summary>
    ''' The bounds (4, 2) are inclusive, so this allocates 5 rows by 3 columns, all zero until
    ''' written.
    ''' </summary>
    Public cycles(,) As UShort = New UShort(4, 2) {}
    Public maxcycles As Single
    Public display_triggers_in_secondary_units As Boolean
    Public msec_per_buff As Single

#Region "DSEG STRUCTURES"
    ''' <summary>
    ''' Thirty UShort fields. The FltDegLocs* constants below give each field's zero-based position
    ''' in declaration order, from SIGN = 0 to PhB = 29. Adding, removing or reordering a field
    ''' means renumbering those constants by hand.
    ''' </summary>
    Public Structure FltDsegStr

        Public SIGN As UShort
        Public ZERO As UShort
        Public FFF0 As UShort
        Public ALL_ONES As UShort
        Public Crr As UShort
        Public Cri As UShort
        Public Crd As UShort
        Public Cir As UShort
        Public Cii As UShort
        Public Cid As UShort
        Public seq0 As UShort
        Public seq1 As UShort
        Public seq2 As UShort
        Public seq3 As UShort
        Public seq4 As UShort
        Public seq5 As UShort
        Public THIRD As UShort
        Public COSLIM As UShort
        Public Fshift As UShort
        Public Freq1 As UShort
        Public Freq2 As UShort
        Public Ffact As UShort
        Public VUP As UShort
        Public VDN As UShort
        Public VOLTS As UShort
        Public FAULT0 As UShort
        Public INDATA As UShort
        Public COS As UShort
        Public BIAS As UShort
        Public PhB As UShort
    End Structure

    ''' <summary>
    ''' A single shared instance that every user reads and writes.
    ''' </summary>
    Public FltDegLocs As FltDsegStr

    Public Const FltDegLocsSIGN As Int16 = 0
    Public Const FltDegLocsZERO As Int16 = 1
    Public Const FltDegLocsFFF0 As Int16 = 2
    Public Const FltDegLocsALL_ONES As Int16 = 3
    Public Const FltDegLocsCrr As Int16 = 4
    Public Const FltDegLocsCri As Int16 = 5
    Public Const FltDegLocsCrd As Int16 = 6
    Public Const FltDegLocsCir As Int16 = 7
    Public Const FltDegLocsCii As Int16 = 8
    Public Const FltDegLocsCid As Int16 = 9
    Public Const FltDegLocsseq0 As Int16 = 10
    Public Const FltDegLocsseq1 As Int16 = 11
    Public Const FltDegLocsseq2 As Int16 = 12
    Public Const FltDegLocsseq3 As Int16 = 13
    Public Const FltDegLocsseq4 As Int16 = 14
    Public Const FltDegLocsseq5 As Int16 = 15
    Public Const FltDegLocsTHIRD As Int16 = 16
    Public Const FltDegLocsCOSLIM As Int16 = 17
    Public Const FltDegLocsFshift As Int16 = 18
    Public Const FltDegLocsFreq1 As Int16 = 19
    Public Const FltDegLocsFreq2 As Int16 = 20
    Public Const FltDegLocsFfact As Int16 = 21
    Public Const FltDegLocsVUP As Int16 = 22
    Public Const FltDegLocsVDN As Int16 = 23
    Public Const FltDegLocsVOLTS As Int16 = 24
    Public Const FltDegLocsFAULT0 As Int16 = 25
    Public Const FltDegLocsINDATA As Int16 = 26
    Public Const FltDegLocsCOS As Int16 = 27
    Public Const FltDegLocsBIAS As Int16 = 28
    Public Const FltDegLocsPhB As Int16 = 29


    ''' <summary>
    ''' Each value is the zero-based position of the field with the same name in ImpDsegStr, from
    ''' ZERO = 0 to ATD_Bias = 26, covering all 27 fields. These constants must change whenever that
    ''' structure's field order changes.
    ''' </summary>
    Public Const ImpDegLocsZERO As Int16 = 0
    Public Const ImpDegLocsALL_ONES As Int16 = 1
    Public Const ImpDegLocsON_MASL As Int16 = 2
    Public Const ImpDegLocsBIG_Y As Int16 = 3
    Public Const ImpDegLocsSIGN As Int16 = 4
    Public Const ImpDegLocsFFF0 As Int16 = 5
    Public Const ImpDegLocsCrr As Int16 = 6
    Public Const ImpDegLocsCri As Int16 = 7
    Public Const ImpDegLocsCrd As Int16 = 8
    Public Const ImpDegLocsCir As Int16 = 9
    Public Const ImpDegLocsCii As Int16 = 10
    Public Const ImpDegLocsCid As Int16 = 11
    Public Const ImpDegLocsVOLTS As Int16 = 12
    Public Const ImpDegLocsSEQR As Int16 = 13
    Public Const ImpDegLocsSEQI As Int16 = 14
    Public Const ImpDegLocsTEMP As Int16 = 15
    Public Const ImpDegLocsIFAULT As Int16 = 16
    Public Const ImpDegLocsuPower As Int16 = 17
    Public Const ImpDegLocsuImped As Int16 = 18
    Public Const ImpDegLocsPDN As Int16 = 19
    Public Const ImpDegLocsPUP As Int16 = 20
    Public Const ImpDegLocsYDN As Int16 = 21
    Public Const ImpDegLocsYUP As Int16 = 22
    Public Const ImpDegLocsPOWERUP As Int16 = 23
    Public Const ImpDegLocsIMPEDDOWN As Int16 = 24
    Public Const ImpDegLocsIWRITE As Int16 = 25
    Public Const ImpDegLocsATD_Bias As Int16 = 26


    ''' <summary>
    ''' Each value is the zero-based position of the field with the same name in FrqDsegStr, from
    ''' SIGN = 0 to DELTA_UP = 26, covering all 27 fields. As with the other two sets, the numbering
    ''' is kept in step with the field order by hand.
    ''' </summary>
    Public Const FrqDegLocsSIGN As Int16 = 0
    Public Const FrqDegLocsFFAULT As Int16 = 1
    Public Const FrqDegLocsZERO As Int16 = 2
    Public Const FrqDegLocsFFF0 As Int16 = 3
    Public Const FrqDegLocsALL_ONES As Int16 = 4
    Public Const FrqDegLocsINDATA As Int16 = 5
    Public Const FrqDegLocsCOS As Int16 = 6
    Public Const FrqDegLocsVOLTS As Int16 = 7
    Public Const FrqDegLocsSEQR As Int16 = 8
    Public Const FrqDegLocsSEQI As Int16 = 9
    Public Const FrqDegLocsCrr As Int16 = 10
    Public Const FrqDegLocsCri As Int16 = 11
    Public Const FrqDegLocsCrd As Int16 = 12
    Public Const FrqDegLocsCir As Int16 = 13
    Public Const FrqDegLocsCii As Int16 = 14
    Public Const FrqDegLocsCid As Int16 = 15
    Public Const FrqDegLocsCOSLIM As Int16 = 16
    Public Const FrqDegLocsFREQ0 As Int16 = 17
    Public Const FrqDegLocsFREQ_SHIFT As Int16 = 18
    Public Const FrqDegLocsFREQ_UP As Int16 = 19
    Public Const FrqDegLocsFREQ_DOWN As Int16 = 20
    Public Const FrqDegLocsWaste2 As Int16 = 21
    Public Const FrqDegLocsVfct2 As Int16 = 22
    Public Const FrqDegLocsVUP As Int16 = 23
    Public Const FrqDegLocsVDN As Int16 = 24
    Public Const FrqDegLocsATD_Bias As Int16 = 25
    Public Const FrqDegLocsDELTA_UP As Int16 = 26

#End Region

#Region "Data Structures"

    ''' <summary>
    ''' Marshals to 6 bytes: one Int16 followed by a FastCount of two UInt16. That size feeds the
    ''' word counts of every structure that embeds a Glitch.
    ''' </summary>
    Public Structure Glitch
        Public level As Int16
        Public Count As FastCount
    End Structure


    Public Structure DisPat
        Public DataBase As UInt16
        Public Action As UInt16
    End Structure

    ''' <summary>
    ''' A DisPat (two words) followed by four more words gives 12 bytes.
    ''' </summary>
    Public Structure Dispatx
        Public Dispatx1 As DisPat
        Public BlockX As UInt16
        Public BlockY As UInt16
        Public OpLim0 As UInt16
        Public OpLim As UInt16
    End Structure

    Public flt_freq_ops As Dispatx
    Public TempDispatX As Dispatx

    Public Structure OnePhase
        Public Flt_Code As UInt16
        Public Value As complex
    End Structure

    Public Structure three_phase
        Public flt_code As UInt16
        Public phaseC As complex
        Public phaseB As complex
        Public phaseA As complex
        Public seq_zer As Glitch
        Public seq_neg As Glitch
        Public pos_seq As complex
    End Structure

    Public Structure do_volts
        Public dv_factor As Int16
        Public deadvolts As Int16
        Public dv_accum11 As UInt16
        Public dv_accum12 As UInt16
        Public dv_accum21 As UInt16
        Public dv_accum22 As UInt16
        Public dv_band As UInt16
        Public Vact As FastCount
        Public dv_count As SlowCount
        Public low_volt As Int16
        Public low_count As FastCount
        Public hi_volt As Int16
    End Structure


    Public Structure do_voltsx
        Public dv_factor As Int16
        Public deadvolts As Int16
        Public dv_accum11 As UInt16
        Public dv_accum12 As UInt16
        Public Vact As FastCount
        Public low_volt As Int16
        Public low_count As FastCount
        Public hi_volt As Int16
    End Structure

    ''' <summary>
    ''' Two Int16 fields give 4 bytes. OnePhase adds a UInt16 code for 6 bytes, which is 3 words.
    ''' </summary>
    Public Structure complex
        Public real As Int16
        Public imag As Int16
    End Structure

    ''' <summary>
    ''' lng covers the same four bytes as real and imag. On a little-endian machine real is the low
    ''' half, so real = 1 and imag = 2 read back as lng = &amp;H00020001 = 131073.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure cplx
        <System.Runtime.InteropServices.FieldOffset(0)> Public lng As Int32
        <System.Runtime.InteropServices.FieldOffset(0)> Public real As Int16
        <System.Runtime.InteropServices.FieldOffset(2)> Public imag As Int16
    End Structure

    Public Structure FastCount
        Public Fbase As UInt16
        Public Fcount As UInt16
    End Structure

    Public Structure SlowCount
        Public Sbase As UInt16
        Public Scount As UInt16
        Public ShySter As UInt16
    End Structure

    Public Structure FreqData
        Public FfltCode As UInt16
        Public NewValue As UInt16
        Public DeadFreq As Int16
        Public Fact As FastCount
        Public OldValue As complex
        Public OldFreq11 As UInt16
        Public OldFreq12 As UInt16
        Public Flimit As Glitch
    End Structure

    Public Structure FrqVolts
        Public SVolts1 As OnePhase
        Public DvFct As UInt16
        Public OurValue As UInt16
        Public ZeroVolts As UInt16
        Public FirstDv As UInt16
        Public FirstDv2 As UInt16
        Public SecondDv As UInt16
        Public SecondDv2 As UInt16
        Public DvBand As UInt16
        Public DvCount As SlowCount
        Public OldValue As complex
        Public FreqFact As UInt16
        Public Freq0 As UInt16
        Public Freq02 As UInt16
        Public Freq1 As UInt16
        Public Freq11 As UInt16
        Public Freq2 As UInt16
        Public Freq12 As UInt16
        Public FreqLim As UInt16
        Public SlowFreq As UInt16
        Public SlowCnt As SlowCount
        Public FastFct As UInt16
        Public OnlyFast As UInt16
        Public OnlyFast2 As UInt16
        Public FastFreq As UInt16
        Public FastCnt As FastCount
    End Structure

    Public Structure ImpVolts
        Public Vr As UInt16
        Public Vi As UInt16
    End Structure

    Public Structure ImpAmperage
        Public Findv As UInt16
        Public Findt As UInt16
        Public Lvalue As complex
        Public Yr As UInt16
        Public Yr2 As UInt16
        Public Yi As UInt16
        Public Yi2 As UInt16
        Public Yband1 As Int16
        Public Yband2 As Int16
        Public YCount As SlowCount
        Public Power As UInt16
        Public Power2 As UInt16
        Public Plim As UInt16
        Public PCount As SlowCount
        Public Vars As UInt16
        Public Vars2 As UInt16
        Public Vlim As UInt16
        Public VCount As SlowCount
        Public TrigStuff As Trigno
    End Structure

    Public Structure Trigno
        Public Cosine As UShort
        Public Sine As UShort
        Public MinVolt As UShort
        Public MinAmps As UShort
    End Structure

#End Region


#Region "DISPATCH_DEFINITIONS"

    ''' <summary>
    ''' ImpActionList, IMPDISPATCHXLIST and ImpWords2Move are read at the same index.
    ''' IMPDISPATCHXLIST is 1 only at index 4 (IAMPS).
    ''' </summary>
    Public ImpActionList() As UInt16 = {&H0, &H7, &H7, &H5, &H9, &H91}

    Public IMPDISPATCHXLIST() As UInt16 = {0, 0, 0, 0, 1, 0}

    ''' <summary>
    ''' Marshal.SizeOf depends only on the structure type, so these counts are fixed when the module
    ''' initialises. The byte count divided by 2 gives 16-bit words: ImpVolts is 4 bytes (2 words)
    ''' and ImpAmperage is 58 bytes (29 words). Adding a field to either structure changes the
    ''' count.
    ''' </summary>
    Public ImpWords2Move() As UInt16 = {&H0, &H0, &H0, _
                                        Marshal.SizeOf(imp_voltage_ptr) / 2, Marshal.SizeOf(ImprtAmperage) / 2, _
                                        0}

    ''' <summary>
    ''' FreqActionList, FreqDispatchxList and FrqWords2Move line up by index. FreqDispatchxList is 1
    ''' at indexes 1, 3 and 5.
    ''' </summary>
    Public FreqActionList() As UInt16 = {&H0, &HF, &HBC, &HD5, &HC2, &HE5}

    Public FreqDispatchxList() As UInt16 = {0, 1, 0, 1, 0, 1}

    ''' <summary>
    ''' Only indexes 1 (FVOLTS1) and 3 (FDIGITAL) have nonzero counts. FrqVolts is 68 bytes (34
    ''' words) and Digits is 16 bytes (8 words).
    ''' </summary>
    Public FrqWords2Move() As UInt16 = {&H0, Marshal.SizeOf(frq_svolts_ptr) / 2, &H0, Marshal.SizeOf(Digit) / 2, &H0, 0}


    ''' <summary>
    ''' Sixteen flags, read at the same index as FltActionList.
    ''' </summary>
    Public FltDispatchListx() As UInt16 = {0, 0, 1, 1, 1, 1, 0, 1, 1, 1, 1, 1, 0, 1, 1, 0}

    ''' <summary>
    ''' In decimal the entries are 0, 188, 297, 181, 347, 87, 496, 504, 500, 362, 329, 68, 272, 203,
    ''' 508, 0. Each one equals a code declared above, from ENDOFSCAN at index 0 to VOLTS3X at index
    ''' 14, and index 15 is 0 again.
    ''' </summary>
    Public FltActionList() As UInt16 = {&H0, &HBC, &H129, &HB5, &H15B, &H57, &H1F0, _
                                        &H1F8, &H1F4, &H16A, &H149, &H44, _
                                        &H110, &HCB, &H1FC, &H0}


    ''' <summary>
    ''' Indexes 0 to 14 line up with FltActionList. For example, index 4 (AMPS1) uses Amps_1, which
    ''' is 12 bytes and so 6 words, and index 11 (ZDIGITAL) uses zdigits, which is 4 bytes and so 2
    ''' words. Entries that are zero belong to actions with no structure attached.
    ''' </summary>
    Public FltWords2Move() As UInt16 = {&H0, &H0, Marshal.SizeOf(Digit) / 2, &H0, _
                                        Marshal.SizeOf(amp1) / 2, Marshal.SizeOf(avolts_1) / 2, &H0, Marshal.SizeOf(Amp3) / 2, _
                                        Marshal.SizeOf(avolts_3) / 2, Marshal.SizeOf(DcxVolt) / 2, Marshal.SizeOf(xdigit) / 2, Marshal.SizeOf(zdigit) / 2, 0, _
                                        Marshal.SizeOf(volt1x) / 2, Marshal.SizeOf(volt3x) / 2}

    ''' <summary>
    ''' Display names for the same indexes as FltActionList, including the two trigger-off entries
    ''' at 3 and 12. Index 15 holds a single space.
    ''' </summary>
    Public TriggerText() As String = {"END OF SCAN", "DISPATCH", "DIGITAL", "OFF-SAVE ALL", "AMPS1", "VOLTS1", "ALINE", "AMPS3", _
                                     "VOLTS3", "DCVOLTSX", "XDIGITAL", "ZDIGITAL", "OFF-LOSE B&O", "VOLTS1X", "VOLTS3X", _
                                     " "}

    ''' <summary>
    ''' Instances of the types named in the word-count tables. Marshal.SizeOf reads their layout,
    ''' not their contents.
    ''' </summary>
    Public Digit As Digits
    Public amp1 As Amps_1
    Public avolts_1 As Volts_1
    Public avolts_1x As volts_1x

    Public Amp3 As Amps_3
    Public avolts_3 As volts_3

    Public DcxVolt As dcx_volts
    Public xdigit As xdigits
    Public zdigit As zdigits

    Public volt1x As volts_1x
    Public volt3x As volts_3x

    Public FqData As FreqData

#End Region


    Public SCFOpen_Flag As Boolean

    Public Structure Doamps
        Public highi As Glitch
    End Structure

    ''' <summary>
    ''' Six UInt16 fields plus a FastCount give 16 bytes. xdigits repeats the first five fields and
    ''' zdigits the first two, in the same order.
    ''' </summary>
    Public Structure Digits
        Public Dflt_Code As UInt16
        Public Normals As UInt16
        Public Ostate As UInt16
        Public Ab_Chg As UInt16
        Public Any_Chg As UInt16
        Public Bad_State As UInt16
        Public Dig_Count As FastCount
    End Structure

    Public Structure Amps_1
        Public amps_one As OnePhase
        Public i1test As Doamps
    End Structure


    Public Structure Amps_3
        Public amps_three As three_phase
        Public i3test As Doamps
    End Structure


    Public Structure Volts_1
        Public volts_one As OnePhase
        Public v1test As do_volts
    End Structure


    Public Structure volts_1x
        Public volts_one As OnePhase
        Public v1test As do_voltsx
    End Structure

    Public Structure xdigits
        Public Dflt_Code As UInt16
        Public Normals As UInt16
        Public Ostate As UInt16
        Public Ab_Chg As UInt16
        Public Any_Chg As UInt16
    End Structure

    Public Structure zdigits
        Public Dflt_Code As UInt16
        Public Normals As UInt16
    End Structure


    Public Structure volts_3
        Public volts_three As three_phase
        Public v3test As do_volts
    End Structure


    Public Structure volts_3x
        Public volts_three As three_phase
        Public v3test As do_voltsx
    End Structure


    ''' <summary>
    ''' Four UInt16 fields and two Glitch structures give 20 bytes, which is 10 words in
    ''' FltWords2Move at index 9.
    ''' </summary>
    Public Structure dcx_volts
        Public DCxflt_code As UInt16
        Public DCxfct As UInt16
        Public DCxvalue11 As UInt16
        Public DCxvalue12 As UInt16
        Public DCxlow As Glitch
        Public DCxhigh As Glitch
    End Structure

#Region "CheckSumConditions"

    Public Check_Flag As Boolean
    Public CRC_Flag As Boolean
    Public CRC_SUM_Flag As Boolean

#End Region


    Public m_BoardNumber As String
    Public m_dspcyclesused As String


#Region " function returns specific bits from a byte as a byte "
    ''' <summary>
    ''' Shifts b right by offset, keeping only the low three bits of offset so the shift is 0 to 7,
    ''' then masks off count bits. For b = &amp;HB4 (180), offset = 2, count = 3: 180 &gt;&gt; 2 =
    ''' 45 (&amp;H2D), and 45 And 7 = 5. An offset of 10 acts as 2, count = 0 gives 0, and a count
    ''' of 8 or more returns the whole shifted byte.
    ''' </summary>
    Public Function GetBitsAsByte(ByVal b As Byte, ByVal offset As Short, ByVal count As Short) As Byte
        Dim byteTemp As Byte = b >> (offset And 7)
        byteTemp = CByte(byteTemp And ((1 << count) - 1))
        Return (byteTemp)
    End Function
#End Region
#Region " function returns specific bits from a ushort as a ushort "
    ''' <summary>
    ''' Does the same extraction as GetBitsAsByte and widens the result. Because the input is one
    ''' Byte, the result never exceeds 255.
    ''' </summary>
    Public Function GetBitsAsUShort(ByVal b As Byte, ByVal offset As Short, ByVal count As Short) As UShort
        Dim Uitemp4 As UShort = CUShort(b >> (offset And 7))
        Uitemp4 = CUShort(Uitemp4 And ((1 << count) - 1))
        Return (Uitemp4)
    End Function
#End Region

    ''' <summary>
    ''' Every converter below places its fields at offset 0, so they share storage. Writing one
    ''' field and reading another copies bytes, not values: there is no range check, rounding or
    ''' exception, and on a little-endian machine the narrower field sees the lowest-order bytes of
    ''' the wider one.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure UShot2ShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
        <System.Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Short2ByteConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
        <System.Runtime.InteropServices.FieldOffset(0)> Public ByteValue As Byte
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Integer2ByteConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
        <System.Runtime.InteropServices.FieldOffset(0)> Public ByteValue As Byte
    End Structure


    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Integer2UShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
        <System.Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Long2UShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public LongValue As Long
        <System.Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Integer2ShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
        <System.Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
    End Structure

    ''' <summary>
    ''' LSWValue covers bytes 0 to 1 and MSBValue bytes 2 to 3 of the 32-bit value, so on a
    ''' little-endian machine they are its low and high 16-bit halves.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure UInt2uShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public ULongValue As Integer
        <System.Runtime.InteropServices.FieldOffset(0)> Public LSWValue As UShort
        <System.Runtime.InteropServices.FieldOffset(2)> Public MSBValue As UShort
    End Structure

    ''' <summary>
    ''' Despite its name, MSBValue sits at offset 0, so on a little-endian machine it holds the low
    ''' byte of UShortValue.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Ushort2ByteConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
        <System.Runtime.InteropServices.FieldOffset(0)> Public MSBValue As Byte
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure ULong2IntegerConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public ULongValue As ULong
        <System.Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure UInt2IntegerConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public UIntValue As UInteger
        <System.Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Double2IntegerConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <System.Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Double2ShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <System.Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Double2SingleConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <System.Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Double2ULongConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <System.Runtime.InteropServices.FieldOffset(0)> Public ULongValue As ULong
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Double2UShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <System.Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Single2DoubleConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <System.Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Single2LongConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <System.Runtime.InteropServices.FieldOffset(0)> Public LongValue As Long
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Single2ShortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <System.Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Single2UshortConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <System.Runtime.InteropServices.FieldOffset(0)> Public UshortValue As UShort
    End Structure

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Ushort2DoubleConverter
        <System.Runtime.InteropServices.FieldOffset(0)> Public UshortValue As UShort
        <System.Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
    End Structure

#Region " function converts single value to u short "
    ''' <summary>
    ''' Splits a 32-bit value into 16-bit halves. For &amp;H12345678, isLow = True gives &amp;H5678
    ''' and False gives &amp;H1234. A negative source such as -1 gives &amp;HFFFF for either half.
    ''' </summary>
    Public Function UInt2uShort(ByVal source As Int32, ByVal isLow As Boolean) As UShort
        Dim convertor As UInt2uShortConverter = New UInt2uShortConverter
        convertor.ULongValue = source
        If isLow = True Then
            Return (convertor.LSWValue)
        End If
        Return (convertor.MSBValue)
    End Function

    ''' <summary>
    ''' Keeps all 16 bits and changes only how the sign is read: &amp;HFFFF becomes -1 and 40000
    ''' becomes -25536. Short2UShort below is the exact inverse, so -1 becomes 65535.
    ''' </summary>
    Public Function UShort2Short(ByVal source As UInt16) As Short
        Dim converter As UShot2ShortConverter = New UShot2ShortConverter
        converter.UShortValue = source
        Return (converter.ShortValue)
    End Function
    Public Function Short2UShort(ByVal source As Int16) As UShort
        Dim converter As UShot2ShortConverter = New UShot2ShortConverter
        converter.ShortValue = source
        Return (converter.UShortValue)
    End Function

#End Region

#Region " function converts single value to byte "
    ''' <summary>
    ''' Keeps only the low byte: &amp;H1234 gives &amp;H34 and -2 gives 254 (&amp;HFE).
    ''' </summary>
    Public Function Short2Byte(ByVal source As Int16) As Byte
        Dim converter As Short2ByteConverter = New Short2ByteConverter
        converter.ShortValue = source
        Return (converter.ByteValue)
    End Function

    ''' <summary>
    ''' Returns the low byte, not the high one. For example, &amp;H1234 gives &amp;H34.
    ''' </summary>
    Public Function Ushort2Byte(ByVal source As UInt16) As Byte
        Dim converter As Ushort2ByteConverter = New Ushort2ByteConverter
        converter.UShortValue = source
        Return (converter.MSBValue)
    End Function

    ''' <summary>
    ''' Keeps the low 8 bits, so 300 gives 44, and -1 gives 255.
    ''' </summary>
    Public Function Integer2Byte(ByVal source As Int32) As Byte
        Dim converter As Integer2ByteConverter = New Integer2ByteConverter
        converter.IntegerValue = source
        Return (converter.ByteValue)
    End Function
#End Region

#Region " function converts single value to UInteger "

    'function converts single value to signed integer
    Public Function ULong2Integer(ByVal source As UInt64) As Int32
        ' Keeps the low 32 bits and reads them as signed. &H100000005 gives 5 and &HFFFFFFFF gives
        ' -1.
        Dim converter As ULong2IntegerConverter = New ULong2IntegerConverter
        converter.ULongValue = source
        Return (converter.IntegerValue)
    End Function

    ''' <summary>
    ''' Keeps the low 16 bits, so 70000 gives 4464 (70000 - 65536), and -1 gives 65535.
    ''' </summary>
    Public Function Integer2UShort(ByVal source As Int32) As UInt16
        Dim converter As Integer2UShortConverter = New Integer2UShortConverter
        converter.IntegerValue = source
        Return (converter.UShortValue)
    End Function


    'function converts single value to signed integer
    Public Function UInt2Integer(ByVal source As UInt32) As Int32
        ' Reads the same 32 bits as signed. &H80000000 gives Int32.MinValue, and any value below
        ' 2^31 passes through unchanged.
        Dim converter As UInt2IntegerConverter = New UInt2IntegerConverter
        converter.UIntValue = source
        Return (converter.IntegerValue)
    End Function

    ''' <summary>
    ''' Returns the low 32 bits of the IEEE 754 bit pattern, not a rounded number. For 1.0 the
    ''' pattern is &amp;H3FF0000000000000, so the result is 0.
    ''' </summary>
    Public Function Double2Integer(ByVal source As Double) As Int32
        Dim converter As Double2IntegerConverter = New Double2IntegerConverter
        converter.DoubleValue = source
        Return (converter.IntegerValue)
    End Function

#End Region


#Region " function converts single value to UShort "

    ''' <summary>
    ''' Keeps the low 16 bits, so 65537 gives 1.
    ''' </summary>
    Public Function Long2UShort(ByVal source As Int64) As UInt16
        Dim converter As Long2UShortConverter = New Long2UShortConverter
        converter.LongValue = source
        Return (converter.UShortValue)
    End Function

    ''' <summary>
    ''' Returns the low 16 bits of the double's bit pattern, so any double whose low bits are zero,
    ''' such as 1.0, gives 0.
    ''' </summary>
    Public Function Double2UShort(ByVal source As Double) As UInt16
        Dim converter As Double2UShortConverter = New Double2UShortConverter
        converter.DoubleValue = source
        Return (converter.UShortValue)
    End Function

    ''' <summary>
    ''' Returns the low 16 bits of the IEEE 754 single pattern. 1.0F is &amp;H3F800000, so it gives
    ''' 0.
    ''' </summary>
    Public Function Single2Ushort(ByVal source As Single) As UInt16
        Dim converter As Single2UshortConverter = New Single2UshortConverter
        converter.SingleValue = source
        Return (converter.UshortValue)
    End Function


    'function converts single value to long
    Public Function Single2Long(ByVal source As Single) As Int64
        ' Only the low four bytes are written, and New leaves the upper four at zero, so the
        ' result is the single's bit pattern read as an unsigned 32-bit value. 1.0F gives
        ' 1065353216 (&H3F800000), and -1.0F gives the positive value 3212836864 (&HBF800000).
        Dim converter As Single2LongConverter = New Single2LongConverter
        converter.SingleValue = source
        Return (converter.LongValue)
    End Function

    Public Function Ushort2Double(ByVal source As UInt16) As Double
        Dim converter As Ushort2DoubleConverter = New Ushort2DoubleConverter
        converter.UshortValue = source
        Return (converter.DoubleValue)
    End Function

#End Region

#Region " function converts single value to signed integer "
    'function converts single value to signed integer
    Public Function Double2Short(ByVal source As Double) As Int16
        ' Returns the low 16 bits of the double's bit pattern, read as signed.
        Dim converter As Double2ShortConverter = New Double2ShortConverter
        converter.DoubleValue = source
        Return (converter.ShortValue)
    End Function
    'function converts single value to signed integer
    Public Function Integer2Short(ByVal source As Int32) As Int16
        ' Keeps the low 16 bits, read as signed: 40000 gives -25536 and 65537 gives 1.
        Dim converter As Integer2ShortConverter = New Integer2ShortConverter
        converter.IntegerValue = source
        Return (converter.ShortValue)
    End Function

    ''' <summary>
    ''' Returns the low 16 bits of the single's bit pattern, read as signed.
    ''' </summary>
    Public Function Single2short(ByVal source As Single) As Int16
        Dim converter As Single2ShortConverter = New Single2ShortConverter
        converter.SingleValue = source
        Return (converter.ShortValue)
    End Function

#End Region

#Region " function converts single value to ULong "
    ''' <summary>
    ''' Returns all 64 bits of the IEEE 754 pattern, so 1.0 gives &amp;H3FF0000000000000.
    ''' </summary>
    Public Function Double2ULong(ByVal source As Double) As UInt64
        Dim converter As Double2ULongConverter = New Double2ULongConverter
        converter.DoubleValue = source
        Return (converter.ULongValue)
    End Function
#End Region

#Region " function converts single value to Double "
    'function converts single value to signed double
    Public Function Single2Double(ByVal source As Single) As Double
        Dim converter As Single2DoubleConverter = New Single2DoubleConverter
        converter.SingleValue = source
        Return (converter.DoubleValue)
    End Function
#End Region

    Public Function Double2Single(ByVal source As Double) As Single
        Dim converter As Double2SingleConverter = New Double2SingleConverter
        converter.DoubleValue = source
        Return (converter.SingleValue)
    End Function

    ''' <summary>
    ''' Has no As clause and no Return, so every call yields Nothing; its only effect is the value
    ''' it leaves in logFile. When logFile is non-empty on entry, that value is used as the
    ''' directory to search. On a second call logFile already holds a file path, so the directory
    ''' search throws and the catch leaves logFile unchanged.
    ''' </summary>
    Public Function SetWinTempDir()
        ' Any exception ends the routine silently, leaving logFile at whatever it held at that
        ' moment: empty, a bare directory, or a directory with "\PolyEdit_Net" appended.
        Try
            ' Tries the tmp variable, then temp, then the shared application data folder, stopping
            ' at the first one that gives a non-empty value.
            If logFile = "" Then
                logFile = Environment.GetEnvironmentVariable("tmp")
            End If
            If logFile = "" Then
                logFile = Environment.GetEnvironmentVariable("temp")
            End If
            If logFile = "" Then
                logFile = Windows.Forms.Application.CommonAppDataPath
            End If
            ' Every top-level PolyEdit_Net*.log file in the chosen directory is deleted before the
            ' new name is picked. A file that is locked or denied is skipped, and the loop goes on
            ' with the rest.
            Dim files() As String = IO.Directory.GetFiles(logFile, "PolyEdit_Net*.log", IO.SearchOption.TopDirectoryOnly)
            Dim attempt As String
            Dim i As Integer
            For i = 0 To files.Length - 1
                Try
                    IO.File.Delete(files(i))
                Catch ex As Exception
                End Try
            Next
            ' logFile temporarily holds the path stem without an extension; the probe loop below
            ' builds candidate names from it.
            logFile = logFile & "\PolyEdit_Net"
            attempt = logFile & ".log"
            ' Usually ends at once, because the deletion above removed earlier files of this name.
            ' A locked file that survived deletion forces a suffix: Now.ToOADate Mod 100 keeps the
            ' fraction, so an OADate of 1234.5 gives "PolyEdit_Net34.5.log". Now is read again on
            ' each pass, so the suffix changes over time.
            While IO.File.Exists(attempt)
                attempt = logFile & Now.ToOADate Mod 100 & ".log"
            End While
            logFile = attempt
        Catch ex As Exception
        End Try
    End Function


#Region "TRIG_INFO"

    'flags used during tds_dpcm.dat file read
    Public Irig_temp_ost As Byte

    ''' <summary>
    ''' The types Byte, Byte and Int16 match IRIG_B.ost, msk and rte, so values can be copied across
    ''' without narrowing.
    ''' </summary>
    Public Irig_temp_msk As Byte
    Public Irig_temp_rte As Int16

    ''' <summary>
    ''' Both array fields are Nothing until other code sizes them, so indexing a fresh TcfBoardInfo
    ''' throws.
    ''' </summary>
    Public Structure TcfBoardInfo
        Public extraLongSegment() As Boolean
        Public BoardProgramType() As Byte
    End Structure
    Public hardware As TcfBoardInfo

    ''' <summary>
    ''' Board program types as held in hardware.BoardProgramType.
    ''' </summary>
    Public Enum BoardProgrammingEnumeration As Byte
        ''' <summary>
        ''' TCF takes the value 1 and TCF1 the value 2, from FAULT_DPM and FREQUENCY_DPM.
        ''' </summary>
        TCF = FAULT_DPM
        TCF1 = FREQUENCY_DPM
    End Enum
    Public Enum ProgramMode As Byte
        ''' <summary>
        ''' scanner has the same value, 1, as BoardProgrammingEnumeration.TCF.
        ''' </summary>
        scanner = FAULT_DPM
    End Enum

    Public Irig_temp_speed As UInt16
    Public Irig_temp_cable As UInt16
    Public Irig_temp_glitch As UInt16
    Public Irig_temp_out_shift As Int32

#End Region

    Public TestStruct As DisPat

    ''' <summary>
    ''' Mdpm is Nothing until ReDim. Each MyDPM element then holds nine array fields that are also
    ''' Nothing, so each one must be allocated for every element before use.
    ''' </summary>
    Public Mdpm() As MyDPM
    Public Structure MyDPM
        Public ChannelId() As UInt16
        Public DigChannelId() As UInt16
        Public SigrecIndex() As Int16
        Public DigrecIndex() As Int16
        Public FolderIndex() As Int16
        Public ChannelType() As Int16
        Public PosnInTypeOrder() As Int16
        Public TriggerType() As Int16
        Public TriggerSubType() As Int16
    End Structure

#Region "CHANNELS_FOLDER"
    ' each folder has it's own type, example 
    '                    folder 1 has signal                 
    '                             3 is digital 
    '                             1 is amps 1
    '                             3is for 3phase voltage
    '                             number of channels presently active = 8 

    Public SmallFolder(31, 11) As UInt16

    '  <folder number><type>
    Public StructureFolder(31, 63) As UInt16
    '  <folder number><channel>
    Public Dtype(4) As Int16
    ''' <summary>
    ''' The bound 76 is inclusive, so each of these two arrays holds 77 entries.
    ''' </summary>
    Public ChannelInCdataOrder(76) As UInt16
    Public ChannelInSignalOrder(76) As UInt16

    ''' <summary>
    ''' Sixteen entries, indexes 0 to 15, the same length as FltActionList.
    ''' </summary>
    Public Words2Move(15) As UInt16

    Public flt_freq_data As FreqData
    Public AnalogTabSettings(3) As Int16


#End Region
    ' precision checking 

    'IEEE definition for 2 * PI as suggested

    Public TWO_PI = 2 * 3.14159265358979323846

    ''' <summary>
    ''' Read as DIG_STATE(row, state): row 0 holds "Open " and "Closed", row 1 holds "Off " and "On
    ''' ". The trailing spaces are part of the text.
    ''' </summary>
    Public DIG_STATE(,) As String = {{"Open ", "Closed"}, {"Off ", "On  "}}
    ''' <summary>
    ''' Three entries, and the last is the empty string.
    ''' </summary>
    Public DigTrig() As String = {"Off", "On", ""}

    Public realcomplex As complex
    Public wrds As cplx
    Public trigno_ptr As Trigno


    ''' <summary>
    ''' These instances supply the types measured by ImpWords2Move and FrqWords2Move. ImprtAmperage
    ''' and imp_amperage_ptr share the type ImpAmperage, but only ImprtAmperage is the one measured.
    ''' </summary>
    Public imp_voltage_ptr As ImpVolts
    Public ImprtAmperage As ImpAmperage
    Public imp_amperage_ptr As ImpAmperage

    Public frq_svolts_ptr As FrqVolts
    ''' <summary>
    ''' Four entries.
    ''' </summary>
    Public DigTranslate() As Byte = New Byte() {18, 19, 17, 0}


    ''' <summary>
    ''' Sixteen entries.
    ''' </summary>
    Public AnaTranslate() As Byte = New Byte() {2, 10, 6, 14, 4, 12, 8, 16, 1, 9, 5, 13, 3, 11, 7, 15}

    ''' <summary>
    ''' The ImpDegLocs* constants give each field's position in this order.
    ''' </summary>
    Public Structure ImpDsegStr
        Public ZERO As UInt16
        Public ALL_ONES As UInt16
        Public ON_MASL As UInt16
        Public BIG_Y As UInt16
        Public SIGN As UInt16
        Public FFF0 As UInt16
        Public Crr As UInt16
        Public Cri As UInt16
        Public Crd As UInt16
        Public Cir As UInt16
        Public Cii As UInt16
        Public Cid As UInt16
        Public VOLTS As UInt16
        Public SEQR As UInt16
        Public SEQI As UInt16
        Public TEMP As UInt16
        Public IFAULT As UInt16
        Public uPower As UInt16
        Public uImped As UInt16
        Public PDN As UInt16
        Public PUP As UInt16
        Public YDN As UInt16
        Public YUP As UInt16
        Public POWERUP As UInt16
        Public IMPEDDOWN As UInt16
        Public IWRITE As UInt16
        Public ATD_Bias As UInt16
    End Structure

    ''' <summary>
    ''' The FrqDegLocs* constants give each field's position in this order.
    ''' </summary>
    Public Structure FrqDsegStr
        Public SIGN As UInt16
        Public FFAULT As UInt16
        Public ZERO As UInt16
        Public FFF0 As UInt16
        Public ALL_ONES As UInt16
        Public INDATA As UInt16
        Public COS As UInt16
        Public VOLTS As UInt16
        Public SEQR As UInt16
        Public SEQI As UInt16
        Public Crr As UInt16
        Public Cri As UInt16
        Public Crd As UInt16
        Public Cir As UInt16
        Public Cii As UInt16
        Public Cid As UInt16
        Public COSLIM As UInt16
        Public FREQ0 As UInt16
        Public FREQ_SHIFT As UInt16
        Public FREQ_UP As UInt16
        Public FREQ_DOWN As UInt16
        Public Waste2 As UInt16
        Public Vfct2 As UInt16
        Public VUP As UInt16
        Public VDN As UInt16
        Public ATD_Bias As UInt16
        Public DELTA_UP As UInt16
    End Structure

    Public ImpDegLocs As ImpDsegStr
    Public FrqDegLocs As FrqDsegStr

#Region "BooleanFlagForDPM"
    Public bAddressFound As Boolean = False
#End Region
#Region "NORMAL_CONDITION"
    Public BTrue As Boolean = False

    ''' <summary>
    ''' The bound 8 is inclusive, so this holds 9 entries.
    ''' </summary>
    Public iDigGroupChans(8) As Int16
#End Region

#Region "INDIVIDUAL_DIGITAL"


    ''' <summary>
    ''' Eight entries.
    ''' </summary>
    Public DspAddresses() As UInt16 = New UInt16() {&H71FE, &HF1FE, &H79FE, &HF9FE, &H75FE, _
                                                 &HF5FE, &H7DFE, &HFDFE}

    ''' <summary>
    ''' New Byte(16) {} allocates 17 elements, indexes 0 to 16. FullOrder and TwistedDsp likewise
    ''' hold 33.
    ''' </summary>
    Public DigitalPlace() As Byte = New Byte(16) {}
    Public RealAnaOrder() As Byte = New Byte(16) {}
    Public FullOrder() As Byte = New Byte(32) {}
    Public TwistedDsp() As Byte = New Byte(32) {}

#End Region


    Public group_list_box_index As Int16
    Public my_group_dpm_index As Int16
    Public group_sig_index As Int16
    Public indv_list_box_index As Int16
    Public my_indv_dpm_index As Int16
    Public indv_dig_index As Int16

    Public previousradiobutton As Int16
    Public trigger_table_index As Int16
    Public dispatchtableindex As Int16
    ''' <summary>
    ''' adidge and ptr are separate copies of these structures; writing to them leaves Digit and
    ''' dataDescriptor unchanged.
    ''' </summary>
    Public adidge As DeclarationsModule.Digits
    Public m_CurrRadioButton As Int32
    Public ptr As DeclarationsModule.IND_DIG_CHANNELS

    Public trigger_list_box_index As Int16
    Public my_dpm_index As Int16
    Public sig_index As Int16
    Public previous_radio_button As Int16

    Public BFT_channel As Int16
    Public isDigitalRadioBtnPressed As Boolean = False
    Public Xdig_Flag As Boolean = False

    Public was_a_3phase_before As Boolean
    Public was_a_lose_bo_before As Boolean

    Public MyDpmIndex As Int16
    Public TriggerListBoxIndex As Int16
    Public num_selected_this_time As Int16
    Public old_state_index As Int16
    ''' <summary>
    ''' Nothing until assigned, like the other arrays here declared without a size.
    ''' </summary>
    Public selected_index_buffer As Int16()
    Public new_state_index As Int16
    Public m_CurrentRadioButton As Int32

    Public old_m_SSRD As String
    Public temp_block() As UInt16
    Public block1_16 As UInt16
    Public block17_32 As UInt16
    Public old_slowdown As Byte

    Public temp_my_dpm_index(6) As Int16
    ''' <summary>
    ''' The bound 31 is inclusive, so this holds 32 entries.
    ''' </summary>
    Public temp_value(31) As UInt16
    Public freq_channel As Int16

#Region "Expand_Controls"

    Public mask As UInt16
    Public old_index_change2abnormal As UInt16
    Public new_index_change2abnormal As UInt16
    Public old_index_anychange As UInt16
    Public new_index_anychange As UInt16
    Public old_index_whileabnormal As UInt16
    Public new_index_whileabnormal As UInt16

    ''' <summary>
    ''' Ten entries.
    ''' </summary>
    Public temp_freq_screen(9) As UInt16
    Public old_temp_int As String
#End Region
#Region "log file output"
    ''' <summary>
    ''' Must stay empty until SetWinTempDir runs, because that routine chooses a folder only when
    ''' this value is empty.
    ''' </summary>
    Public logFile As String = ""
    Public saveflag As Boolean = False
#End Region

#Region "FILE STREAM"
    ''' <summary>
    ''' Nothing until other code opens a stream.
    ''' </summary>
    Public sw As IO.StreamWriter
#End Region
    Public xseg As UInt16
    Public WordsScanned As UInt16
    Public ulTemp As ULong
    Public FornewValue As Single
    Public DSP_Speed As Single
    Public Host_Speed As Single
    Public DSPscanrate As Single
    Public DickScanRate As Single

    Public temp_tripmask As Short
    Public temp_hostspeed As Double
    Public temp_dspspeed As Double
    Public temp_slowdown As Byte
    Public temp_jumper As Byte
    Public savedickscanrate As Single
    Public temp_system_freq As UInt16
    Public temp_X As UInt16
    Public temp_Y As UInt16
    ''' <summary>
    ''' Thirty-one Chars, indexes 0 to 30.
    ''' </summary>
    Public temp_string(30) As Char

#Region "List_Functional_file"

    Public AmpsApply As Boolean
    Public VoltS3ApplyFlag As Boolean
    Public DcVoltsApply As Boolean
    Public Amps3Apply As Boolean
    Public Volts1Apply As Boolean
    Public Volts1xApply As Boolean
    Public Vols3xApply As Boolean
    Public SavedRate As Single
    Public StopAtDisplayLine As Short
    Public AnalogRadioBtnClicked As Boolean
    Public selectedFreqDigitalsList() As Integer
    Public selectedTriggerDigitalsList() As Integer
    Public selectedDigitalsList() As Integer
    Public selectedDigitalsListView() As Integer
    Public BTempone As Byte
    Public reassembler As ULong
    Public uiThisDPM As UInt16
    Public volts1xtemp_string As String
    ''' <summary>
    ''' Four arrays of 256 entries each, indexes 0 to 255.
    ''' </summary>
    Public m_chanid(255) As UInt32
    Public m_scanoffset(255) As UInt32
    Public m_wordmask(255) As UInt32
    Public m_Dname(255) As String
    ''' <summary>
    ''' Fifteen entries; alllist2_tab_settings on the next line holds 3.
    ''' </summary>
    Public volts1xtemp_value(14) As UInt16
    Public alllist2_tab_settings(2) As Integer
    Public uiTemp As UInt16
    Public uiPrimary As UInt16
    Public uiSecondary As UInt16
    Public AnalogsPerDCM As UInt16
    Public DigitalsPerDCM As UInt16
    Public UiTriggerAction As UInt16
    Public UiRecordType As UInt16
    Public DspType As UInt16
    Public DispStartAddress As UInt16
    Public SecondProcessor As UInt16
    Public RestartAddress As UInt16
    Public DispatchListAddress As UInt16
    Public HoldOffCounter As UInt16
    Public fr_loc As UInt16
    Public data_base_address As UInt16

#End Region
    Public cancelflag As Boolean
    Public BType As Byte
    Public FPSF As Double

#Region "GLOBAL_TIMINGS_DSP(SPEED)"
    Public DSPSpeed As Double
    ''' <summary>
    ''' HostSpeed is ULong while DSPSpeed is Double, so arithmetic that mixes the two takes the
    ''' wider type.
    ''' </summary>
    Public HostSpeed As ULong
    Public old_host_speed As Int32
    Public old_host As Single
#End Region

    Public iNumFaults As Int16
    Public iNumFreqs As Int16
    Public iNumAnalogs As Int16
    Public iNumCounters As Int16
    Public iNumDigitals As Int16
    Public bDirty As Int16
    Public Boundary As Int16
    Public ToatalBoardCount As Int16
    Public EntriesPerDcm As Int16
    Public First As Int16
    Public Second As Int16
    Public Third As Int16
    Public Fourth As Int16
    Public iCurrentDPM As Int16
    Public iFreqChan As Int16

#Region "DCF_FILE"
    ''' <summary>
    ''' In VB one As clause covers every name in the list, so all four of these are Int16.
    ''' </summary>
    Public xseg_offset, dseg_offset, gseg_offset, pseg1_offset As Int16
    Public pseg2_offset As Int16
    Public recorder_offset As Int16
    Public crc_offset As Int16
    Public first_ForF_board As Int16

#End Region

#Region "PACKAGECLASS_FORMAT"

    Public ProcessFlag As Boolean
    Public HmLSelectFlag As Boolean
    Public DpmFlag As Boolean
    Public HmLSelectedIndex As Int16
#End Region
#Region "RECORDER_STRUCTURE"

#Region "Non-Fixed Structures"
    ''' <summary>
    ''' graphtitle is a two-dimensional array that stays Nothing until ReDim gives it both sizes.
    ''' GRAPH_NAMESW holds the same fields with Byte in place of Char.
    ''' </summary>
    Public Structure GRAPH_NAMES
        Public graphtitle(,) As Char
        Public graphzerospare1 As UInt16
        Public graphzerospare2 As UInt16
    End Structure

    Public Structure GRAPH_NAMESW
        Public graphtitle(,) As Byte
        Public graphzerospare1 As UInt16
        Public graphzerospare2 As UInt16
    End Structure


    ''' <summary>
    ''' GRAPH_TRACEW keeps this field order but narrows color, n_a and flags_2_16 to Byte. Copying
    ''' between the two needs a conversion that fails or truncates for values above 255.
    ''' </summary>
    Public Structure GRAPH_TRACE
        Public color As Char
        Public chan As UInt16
        Public width As Single
        Public scale As Single
        Public n_a As UInt16
        Public flags_2_16 As UInt16
        Public spare As UInt16
    End Structure

    Public Structure GRAPH_TRACEW
        Public color As Byte
        Public chan As UInt16
        Public width As Single
        Public scale As Single
        Public n_a As Byte
        Public flags_2_16 As Byte
        Public spare As UInt16
    End Structure

    ''' <summary>
    ''' count is a separate field; nothing in this structure ties it to the length of gtrace, so
    ''' code that fills one must update the other.
    ''' </summary>
    Public Structure GRAPH
        Public count As UInt16
        Public stretch As UInt16
        Public gtrace() As GRAPH_TRACE
    End Structure

    Public Structure GRAPHW
        Public count As UInt16
        Public stretch As UInt16
        Public gtrace() As GRAPH_TRACEW
    End Structure

#End Region

#Region "Old Structures"


    ''' <summary>
    ''' The two variants differ only in the recorder field: RecorderStruct here, and RecorderStructW
    ''' in tcf_structureW.
    ''' </summary>
    Public Structure tcf_structure

        Public dsp() As DSP

        Public pseg1() As UShort

        Public pseg2() As UShort

        Public recorder As RecorderStruct

        Public crc_sum As UShort

    End Structure

    Public Structure tcf_structureW

        Public dsp() As DSP

        Public pseg1() As UShort

        Public pseg2() As UShort

        Public recorder As RecorderStructW

        Public crc_sum As UShort

    End Structure

    ''' <summary>
    ''' TCF and TcfWriteData are separate instances, so changes to one are not seen in the other
    ''' until code copies them across.
    ''' </summary>
    Public TCF As tcf_structure
    Public TcfWriteData As tcf_structureW

    ''' <summary>
    ''' dcm_prog, fillers, xseg, dseg and gseg are arrays that stay Nothing until sized. info
    ''' overlays three layouts on the same bytes.
    ''' </summary>
    Public Structure DSP

        Public prefault As Byte
        Public postfault As Byte
        Public minfault As Byte
        Public maxfault As Byte
        Public boards As Byte
        Public cminus1 As Byte
        Public dpm_addr As UShort
        Public dcm_prog() As Byte
        Public slowdown As Byte
        Public prog_index As Byte
        Public fillers() As Byte
        Public info As _INFO
        Public xseg() As UShort
        Public dseg() As UShort
        Public gseg() As UShort
    End Structure


    ''' <summary>
    ''' RecorderStructW has no dummy1, SCF_Time or RTC_* fields and keeps the text fields as Byte
    ''' arrays, so copying between the two drops those values and needs each character narrowed.
    ''' </summary>
    Public Structure RecorderStruct

        Public dummy1() As Byte
        Public SCF_Time As UInt32
        Public RTC_Sample_rate As UInt16
        Public RTC_Cable_delay As UInt16
        Public RTC_Glitch_cntr As UInt16
        Public RTC_Irigb_out_shift As Int32
        Public dummy2() As Byte
        Public dummy3 As Byte
        Public call_and_time As Byte
        Public portspeeds As Byte
        Public floppy As Byte
        Public memory_limit As UShort
        Public overwrite_mask As UShort
        Public station_name() As Char
        Public label() As Char
        Public phone() As Char
        Public modem_type As Byte
        Public overview_compression As Byte
        Public overview_set As Short
        Public irigb As IRIG_B
    End Structure

    Public Structure RecorderStructW
        Public dummy2() As Byte
        Public dummy3 As Byte
        Public call_and_time As Byte
        Public portspeeds As Byte
        Public floppy As Byte
        Public memory_limit As UShort
        Public overwrite_mask As UShort
        Public station_name() As Byte
        Public label() As Byte
        Public phone() As Byte
        Public modem_type As Byte
        Public overview_compression As Byte
        Public overview_set As Short
        Public irigb As IRIG_B
    End Structure

    Public Structure IRIG_B

        Public ost As Byte

        Public msk As Byte

        Public rte As Short


    End Structure


#End Region


#End Region

#Region "Scans"
    ''' <summary>
    ''' one, two and three all begin at offset 0 and share the same bytes. jumper shares byte 1 with
    ''' the high byte of SpeedLSW, and packFactor shares byte 2 with SpeedMSB, so writing one view
    ''' changes the others.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure _INFO

        <System.Runtime.InteropServices.FieldOffset(0)> Dim one As _ONE

        <System.Runtime.InteropServices.FieldOffset(0)> Dim two As _TWO

        <System.Runtime.InteropServices.FieldOffset(0)> Dim three As _THREE

    End Structure

    Public Structure _ONE

        Public dummy1 As Byte

        Public jumper As Byte

        Public packFactor As Byte

    End Structure

    ''' <summary>
    ''' _TWO and _THREE have identical field types and order, so either view reads the same values
    ''' from an _INFO.
    ''' </summary>
    Public Structure _TWO

        Public SpeedLSW As UInt16

        Public SpeedMSB As Byte

    End Structure

    Public Structure _THREE

        Public SpeedLSW As UInt16

        Public SpeedMSB As Byte

    End Structure

#End Region

#Region "CONVERT_TEMP_FILE_TO_DCF"

    Public Structure _asets

        Public secondary As Single

        Public second As UInt16

        Public primary As UInt16

        Public calib As Single

        Public gunits() As Char

    End Structure

    ''' <summary>
    ''' Narrows second and primary from UInt16 to the Byte fields second and prime, so values above
    ''' 255 cannot be copied over without overflow or truncation.
    ''' </summary>
    Public Structure _asetsW

        Public secondary As Single

        Public second As Byte
        Public prime As Byte

        Public calib As Single

        Public gunits() As Byte

    End Structure

    Public Structure _dstat

        Public state As UInt16

    End Structure

    Public Structure _oData

        Public ccnt As UInt16

        Public rate As UInt16

        Public pfcnt As UInt16

        Public lkcnt As UInt16

        Public chan() As UInt16

    End Structure

    ''' <summary>
    ''' Holds the same fields, in the same order and types, as _oData.
    ''' </summary>
    Public Structure _oDataW
        Public ccnt As UInt16
        Public rate As UInt16
        Public pfcnt As UInt16
        Public lkcnt As UInt16
        Public chan() As UInt16
    End Structure

    Public Structure _sigrec

        Public chanl As UInt16

        Public flags As UInt16

        Public pwr_flags As UInt16

        Public glable() As Char

        Public IV_pair As UInt16

        Public vdata As _vdata

        Public ident() As Char

    End Structure

    ''' <summary>
    ''' flags, pwr_flags and IV_pair are UInt16 in _sigrec but Byte here, and the Char arrays become
    ''' Byte arrays. Every copy between the two therefore narrows.
    ''' </summary>
    Public Structure _sigrecW

        Public chanl As UInt16
        Public flags As Byte
        Public pwr_flags As Byte

        Public glable() As Byte

        Public IV_pair As Byte

        Public vdata As _vdataW

        Public ident() As Byte

    End Structure
    Public Structure _vdata

        Public dstat As _dstat

        Public asets As _asets

    End Structure

    Public Structure _vdataW

        Public dstat As _dstat

        Public asets As _asetsW

    End Structure

    Public Structure odd_crap

        Public time_trace As UInt16

        Public time_mask As UInt16

        Public irig_b As Char

        Public trip_mask As UInt16

        Public num_trip_markers As Char

        Public trip_high As Char

        Public timelow As UInt16

        Public screen_mode As Char

        Public graph_mode As Char

        Public upper_info_mode As Char

        Public scf_type As Char

        Public active_digitals As UInt16

        Public timehigh As UInt16

        Public print_mag As UInt16

        Public hard_graph As UInt16

        Public whats_it As UInt16

        Public init_qtrs As Char

        Public last_qtrs As Char

        Public flags As UInt16

        Public saved_mag_factor As UInt16

        Public spare1 As UInt16

    End Structure

    ''' <summary>
    ''' Keeps the field order of odd_crap, but each Char field is a Byte here.
    ''' </summary>
    Public Structure odd_crapW
        Public time_trace As UInt16
        Public time_mask As UInt16
        Public irig_b As Byte
        Public trip_mask As UInt16
        Public num_trip_markers As Byte
        Public trip_high As Byte
        Public timelow As UInt16
        Public screen_mode As Byte
        Public graph_mode As Byte
        Public upper_info_mode As Byte
        Public scf_type As Byte
        Public active_digitals As UInt16
        Public timehigh As UInt16
        Public print_mag As UInt16
        Public hard_graph As UInt16
        Public whats_it As UInt16
        Public init_qtrs As Byte
        Public last_qtrs As Byte
        Public flags As UInt16
        Public saved_mag_factor As UInt16
        Public spare1 As UInt16
    End Structure
  
    ''' <summary>
    ''' Every array field starts as Nothing, so code must size sigrec, tdata and digitalchannel, and
    ''' the arrays inside each element, before indexing them.
    ''' </summary>
    Public Structure _Data_Descriptor

        Public o_data As _oData

        Public sigrec() As _sigrec

        Public graphname As GRAPH_NAMES

        Public tdata() As GRAPH

        Public oddcrap As odd_crap

        Public digitalchannel() As IND_DIG_CHANNELS

        ''' <summary>
        ''' The SCF's 4-byte trailing check.
        ''' </summary>
        Public AppCRC As Integer

    End Structure

    Public dataDescriptor As _Data_Descriptor
    ''' <summary>
    ''' Has no graphname and no AppCRC. IND_DIG_CHANNELSW carries its own AppCRC, typed Long.
    ''' </summary>
    Public Structure _Data_DescriptorW

        Public o_data As _oDataW

        Public sigrec() As _sigrecW

        Public tdata() As GRAPHW

        Public oddcrap As odd_crapW

        Public digitalchannel() As IND_DIG_CHANNELSW

    End Structure
    Public WriteData As _Data_DescriptorW

#End Region



#Region "Digital_Structures"
    ''' <summary>
    ''' norm_bits and packed are two names for one UShort, so writing either one changes both.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)> _
    Public Structure Bits
        <System.Runtime.InteropServices.FieldOffset(0)> Public norm_bits As UShort
        <System.Runtime.InteropServices.FieldOffset(0)> Public packed As UShort
    End Structure

    Public Structure IND_DIG_CHANNELS
        Public chan As UShort
        Public mask As UShort
        Public packedBits As Bits
        Public nomenclature As UShort
        Public filter_time As UShort
        Public glabel() As Char
        Public glabel_extension As Char
        Public ident() As Char
    End Structure

    ''' <summary>
    ''' packedBits becomes a plain UShort named packed, and the Char fields become Byte.
    ''' </summary>
    Public Structure IND_DIG_CHANNELSW
        Public chan As UShort
        Public mask As UShort
        Public packed As UShort
        Public nomenclature As UShort
        Public filter_time As UShort
        Public glabel() As Byte
        Public glabel_extension As Byte
        Public ident() As Byte
        Public AppCRC As Long
    End Structure

#End Region
#Region "Aphase_BPhase_Cphase"
    Public Aphase_index As Short
    Public Bphase_index As Short
    Public Cphase_index As Short
    Public sigindex As Short
#End Region

End Module
