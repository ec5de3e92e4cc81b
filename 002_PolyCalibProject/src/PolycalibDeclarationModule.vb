' Holds the shared state and record layouts for the calibration program. This includes scan and
' time bookkeeping, per-channel working arrays, and configuration structures for signals, digital
' channels, graphs, recorder and DSP boards. It also creates the single CalibChannel and CCalibDoc
' instances that every caller reaches through module scope. Most record structures come in two
' forms, a Char or wider-field form and a W form built mostly from Bytes. Their field types
' differ, so moving data between the two means converting member by member. Explicit-layout
' structures lay two types over the same offset, and the conversion functions use them to
' reinterpret bytes instead of converting values. SetWinTempDir picks a temp folder, removes older
' Polycalb_Net logs there and leaves a free log path in logFile.
Partial Module PolycalibDeclarationModule

    Public HeadTime, selItem, X01Rec, ActualRecName As String
    Public stxt, ctxt, gtxt As String
    Public Numselectedthistime As Short
    Public ar, dr, Saveflag, closeflag As Boolean
    Public cflag As Boolean
    Public glableindex As Integer
    ''' <summary>
    ''' The time-stamp parts are unsigned 16-bit values, so none can go negative. A DayofYear value
    ''' can be turned into month and day with the findmonth table near the end of the module.
    ''' </summary>
    Public Yr, DayofYear, Hours, Minutes, Sec As UShort
    ''' <summary>
    ''' These module-level structure instances hold their values directly and start with every field
    ''' zero.
    ''' </summary>
    Public xdigit As xdigits
    Public zdigit As zdigits
    Public volt1x As volts_1x
    Public volt3x As volts_3x
    Public header_size As UShort
    ''' <summary>
    ''' The array members of this descriptor are Nothing until sized with ReDim or New. That covers
    ''' sigrec, tdata, digitalchannel and the nested chan, glable, glabel and ident arrays, and code
    ''' must allocate them before indexing.
    ''' </summary>
    Public WriteData As _Data_DescriptorW

    ''' <summary>
    ''' In VB an array declared with bound N has N+1 elements, so a count limit and an index limit
    ''' differ by one when sizing arrays from these constants.
    ''' </summary>
    Public Const MAXSIG As Integer = 127
    Public Const MAXDIG As Integer = 256

    ''' <summary>
    ''' Values of sigrec.flags. SIGF_ACTIVE is the flags value of an active analog channel.
    ''' </summary>
    Public Enum SIGREC_FLAG
        SIGF_ACTIVE = 1
    End Enum

    Public Check_Flag, CRC_SUM_Flag As Boolean
    ''' <summary>
    ''' CRC_Flag is set False explicitly. Check_Flag and CRC_SUM_Flag on the line above get the same
    ''' False from the Boolean default.
    ''' </summary>
    Public CRC_Flag As Boolean = False
    Public new_state_index As Short
    Public HaveChanged_TcfData As Boolean
    Public old_m_SSRD As String

#Region "new_Io_filter  declarations"

    ''' <summary>
    ''' One digital channel record is 50 bytes: five UInt16 (10 bytes), 9 label bytes, 1 extension
    ''' byte and 30 ident bytes, as laid out on IND_DIG_CHANNELS. Stepping through a block of
    ''' records in units of this size keeps each record aligned.
    ''' </summary>
    Public Const sizeOfDigiChnl As Integer = 50
    ''' <summary>
    ''' SetWinTempDir's exception handler writes through this shared writer. It therefore has to be
    ''' opened before any code that may log through it runs.
    ''' </summary>
    Public sw As System.IO.StreamWriter
    'Original Scan information
    Public Numdatascans, Originalstartscan, Originalstopscan, Startscan, Stopscan As Long
    Public Numheaderscans, Inlink As Integer
    ''' <summary>
    ''' The scan positions on the lines above are 64-bit Long, while these times are Single. Scan
    ''' numbers are exact, but times carry single-precision rounding.
    ''' </summary>
    Public Originalstarttime, Originalstoptime, Starttime, Stoptime As Single
    Public Hertz As UInteger
    'processing options
    Public Groupfourierflag As Boolean
    ' Multiple array variables
    Public Channelinsigrec(76) As UInteger
    ''' <summary>
    ''' Channelinsigrec and Channelinscanorder have bound 76, giving 77 entries (0 to 76). The
    ''' per-channel Temp arrays below have bound 64, giving 65 entries, so an index valid for these
    ''' two can be out of range for those.
    ''' </summary>
    Public Channelinscanorder(76) As Integer
    Public Processedindexbuffer(64) As Integer
    Public Tempcalib(64), Tempsecondarycalib(64) As Double
    ''' <summary>
    ''' Each of these two Char arrays is 65 rows by 11 characters (indices 0 to 10). Tempgraphunits
    ''' holds units text and Graphchannellabel holds label text, one row per channel slot.
    ''' </summary>
    Public Tempgraphunits(64, 10) As Char
    Public Tempprimary(64), Tempsecondary(64) As UInteger
    Public Graphchannellabel(64, 10) As Char
    Public Tempsignalinput(64) As Double
    Public Tempcalculationtype(64) As Integer
    Public Tempdcb(64), Temptrms(64), Temphd(64) As Double
    ''' <summary>
    ''' Selectedindexbuffer, Buffoffset, Processedindexbuffer and the Temp arrays all share the
    ''' index range 0 to 64. One slot number therefore addresses the matching entry in each of them.
    ''' </summary>
    Public Selectedindexbuffer(64) As Boolean
    Public Buffoffset(64) As Integer
    Public Numberofanalogchannels As Integer
    Public BRecordLoaded As Boolean
    ''' <summary>
    ''' Thetime is a single shared time record. Its strings start as Nothing and its found flags as
    ''' False until clock detection fills them.
    ''' </summary>
    Public Thetime As CTimeprocessing
    '****** TIME STUCTURE *******
    Public Structure CTimeprocessing
        Public theClockScan As Long ' scan number when clock pulse is on
        Public theIRIGBstring As String ' used to display irigb clock time on screen
        Public theDosScan As Long ' scan number when clock pulse is on
        Public theDOSstring As String ' used to display dos clock time on screen
        Public theTriggerScan As Long ' scan number when clock pulse is on
        Public theTRIGGERstring As String
        Public hdr_clock As Integer ' what the header said 1 = irigb else standard dos
        Public recd_clock As Integer ' what the recorder found 1 = irigb else standard dos found
        Public foundDosClock As Boolean
        Public foundIrigbClock As Boolean
        Public foundTriggerClock As Boolean
    End Structure

#End Region
    Public record_name As String

    '
    '   definitions for the trigger course, inlink,dcb routines
    '
    Public Const TRIGGER As Integer = 10
    ''' <summary>
    ''' YES is 1 and NO is 2, not 0, so a zero-initialised Integer matches neither. Code testing for
    ''' NO must compare against NO instead of relying on the default.
    ''' </summary>
    Public Const YES As Integer = 1
    Public Const NO As Integer = 2
    Public Const INLINK2 As Integer = 2
    Public Const INLINK3 As Integer = 3

    '   definitions for tcf compatibility version
    Public Const NO_VERSION As Integer = 0 ' not recording either time or medium file
    Public Const DCB As Integer = 3

    '   definitions used for the irigb trigger processing
    Public Const NO_CLOCK As Integer = 0  ' special code used to find tcf version
    ''' <summary>
    ''' The clock codes 0 to 3 reuse values of unrelated constants here: CMOS and YES are both 1,
    ''' and IRIGB and NO are both 2. The compiler cannot catch a constant taken from the wrong
    ''' group.
    ''' </summary>
    Public Const CMOS As Integer = 1 ' special code used to find tcf version
    Public Const IRIGB As Integer = 2
    Public Const TRIGGER_CLOCK As Integer = 3  'is also made by fpd triggers

    ''' <summary>
    ''' INIT_IRIG through IRIG_DONE are consecutive values 0 to 6 with no gaps, so code that steps
    ''' through or range-checks them depends on that order. CCalibDoc.irig_state is an Integer that
    ''' can hold any of them.
    ''' </summary>
    Public Const INIT_IRIG As Integer = 0
    Public Const FIND_REF As Integer = 1
    Public Const REF_P0 As Integer = 2
    Public Const NEXT_P As Integer = 3
    Public Const RESTART_SEARCH As Integer = 4
    Public Const DATA_PULSE As Integer = 5
    Public Const IRIG_DONE As Integer = 6

    ''' <summary>
    ''' The pulse codes 0, 16 and 1 are distinct but not consecutive. They suit equality tests, not
    ''' direct use as array indices.
    ''' </summary>
    Public Const ZERO_PULSE As Integer = 0
    Public Const ONE_PULSE As Integer = 16
    Public Const REF_PULSE As Integer = 1


    ' used in the calibration process
    Public Const NORMAL_TC As Integer = 1
    Public Const TWO_CLOCKS As Integer = 2

    ''' <summary>
    ''' The CalibChannel harmonic arrays are declared with bound 78, giving 79 entries (0 to 78).
    ''' HARM_LIMIT and those bounds must change together, because raising the limit alone would let
    ''' harmonic loops index past the arrays.
    ''' </summary>
    Public Const HARM_LIMIT As Integer = 78 ' limit the number of harmonics
    Public Const VDC As Integer = 5
    Public Const TRMS As Integer = 4

    ''' <summary>
    ''' PI is kept to five decimals, and DEGPERRAD equals 180 divided by that PI (3.14159 ×
    ''' 57.2958279 ≈ 180.0000). Converting radians to degrees with DEGPERRAD and back with PI
    ''' therefore returns close to the starting value.
    ''' </summary>
    Public Const PI As Double = 3.14159
    Public Const DEGPERRAD As Double = 57.2958279
    ''' <summary>
    ''' For a sine wave, SQRT2 relates peak and RMS: a peak of 100 gives 100 / 1.414213562 ≈ 70.71
    ''' RMS.
    ''' </summary>
    Public Const SQRT2 As Double = 1.414213562

    ''' <summary>
    ''' GRAPH_TRACEW below has the same members, but color is Byte there instead of Char, and n_a
    ''' and flags_2_16 are Byte instead of UShort. Copying between the two needs a conversion for
    ''' each of those fields.
    ''' </summary>
    Public Structure GRAPH_TRACE ' controls the processing of the next graph
        Public color As Char ' color and style
        Public chan As UShort ' number of graph channel
        Public width As Single
        Public scale As Single
        Public n_a As UShort ' unused here
        Public flags_2_16 As UShort
        Public spare As UShort
    End Structure

    Public Structure GRAPH_TRACEW ' controls the processing of the next graph
        Public color As Byte ' color and style
        Public chan As UShort ' number of graph channel
        Public width As Single
        Public scale As Single
        Public n_a As Byte ' unused here
        Public flags_2_16 As Byte
        Public spare As UShort
    End Structure


    ''' <summary>
    ''' graphtitle is an unsized two-dimensional array that must be created with ReDim before use.
    ''' Its first dimension decides how many titles it can hold.
    ''' </summary>
    Public Structure GRAPH_NAMES ' control the configuration of the 4 graphs
        Public graphtitle(,) As Char ' label each of the 4 graphs
        Public graphzerospare1 As UShort ' safety net for 5 or more graphs
        Public graphzerospare2 As UShort
    End Structure
    Public Structure GRAPH_NAMESW ' control the configuration of the 4 graphs
        Public graphtitle(,) As Byte ' label each of the 4 graphs
        Public graphzerospare1 As UShort ' safety net for 5 or more graphs
        Public graphzerospare2 As UShort
    End Structure

    ''' <summary>
    ''' gtrace is a dynamic array that starts as Nothing, so a freshly declared GRAPH has no traces
    ''' until the array is allocated.
    ''' </summary>
    Public Structure GRAPH ' control the configuration of the entire graph
        Public count As UShort ' keep track of the number of the graph
        Public stretch As UShort
        Public gtrace() As GRAPH_TRACE
    End Structure
    Public Structure GRAPHW ' control the configuration of the entire graph
        Public count As UShort ' keep track of the number of the graph
        Public stretch As UShort
        Public gtrace() As GRAPH_TRACEW
    End Structure

    ''' <summary>
    ''' PRINT_GRAPHS and PRINT_GRAPHW are field-for-field identical (four UShort values), so one
    ''' copies to the other member by member with no conversion.
    ''' </summary>
    Public Structure PRINT_GRAPHS
        Public g1 As UShort
        Public g2 As UShort
        Public g3 As UShort
        Public g4 As UShort
    End Structure
    Public Structure PRINT_GRAPHW
        Public g1 As UShort
        Public g2 As UShort
        Public g3 As UShort
        Public g4 As UShort
    End Structure

    ''' <summary>
    ''' odd_crapW below has the same names, but many types differ. active_digitals, hrd_mag and
    ''' saved_mag_factor are UShort here but Integer there, and i_from_end and saved_gnum are Byte
    ''' here but UShort there. time_high_mark is SByte here and Byte there, and the text-like
    ''' members are Char here and Byte there. odd_crapW also lacks reservedbits, so a copy between
    ''' them must convert each field and drop that one.
    ''' </summary>
    Public Structure odd_crap
        Public time_trace As UShort ' non zero means time trace
        Public time_mask As UShort 'should time trace save files
        Public time_high_mark As SByte  ' used with s, just tells the time code to print
        Public trip_mask As UShort ' if set mark the channels trip state
        Public num_trip_markers As Char
        Public trip_high As Char ' just tells the trip mask how many trip markers there are
        Public printer_type As Char   ' tells whether is usb or usb
        Public printer_mode As Char
        Public screen_mode As Byte  ' 80 col = 1 else 2 25 by 80
        Public graph_mode As Char  ' controls the color of the graph displayed on the screen
        Public upper_info_mode As Byte 'turns on an off the upper time and event display
        Public scf_type As Byte 'dos text =0 ,  ascii with vectors = 1 or ascii with out vectors = 2
        Public active_digitals As UShort  ' selects the types of digitals
        Public hrd_pnl As UShort '   0 = full screen
        Public hrd_mag As UShort '     1 to 4 pants
        Public hard_graph As UShort '   one trace or overlayed
        Public i_from_end As Byte
        Public saved_gnum As Byte 'num chans for display
        Public init_qtrs As Byte
        Public last_qtrs As Byte
        Public flags As Byte
        Public reservedbits As Byte
        Public saved_mag_factor As UShort
        Public spare1 As UShort
    End Structure

    Public Structure odd_crapW
        Public time_trace As UShort ' non zero means time trace
        Public time_mask As UShort ' should time trace save files
        Public time_high_mark As Byte
        Public trip_mask As UShort  ' if set mark the channels trip state
        Public num_trip_markers As Byte  ' just tells the trip mask how many trip markers there are
        Public trip_high As Byte
        Public printer_type As Byte  ' tells whether is usb or usb
        Public printer_mode As Byte
        Public screen_mode As Byte ' 80 col = 1 else 2 25 by 80
        Public graph_mode As Byte ' controls the color of the graph displayed on the screen
        Public upper_info_mode As Byte 'turns on an off the upper time and event display
        Public scf_type As Byte 'dos text =0 ,  ascii with vectors = 1 or ascii with out vectors = 2
        Public active_digitals As Integer ' selects the types of digitals
        Public hrd_pnl As UShort ' 0 = full screen   1 to 4 pants
        Public hrd_mag As Integer ' 0 = full screen   1 to 4 pants
        Public hard_graph As UShort ' one trace or overlayed
        Public i_from_end As UShort
        Public saved_gnum As UShort 'num chans for display
        Public init_qtrs As Byte
        Public last_qtrs As Byte
        Public flags As Byte      ' Synch for screen and print
        Public saved_mag_factor As Integer
        Public spare1 As UShort
    End Structure

    ''' <summary>
    ''' _oDataW and _oData have the same UShort members. Assigning chan from one to the other shares
    ''' a single array object instead of duplicating its values, because arrays are reference types.
    ''' </summary>
    Public Structure _oDataW
        Public ccnt As UShort
        Public rate As UShort
        Public pfcnt As UShort
        Public lkcnt As UShort
        Public chan() As UShort
    End Structure

    ''' <summary>
    ''' This Byte-based counterpart keeps packed as a plain UShort instead of the Bits overlay,
    ''' holds its labels in Byte arrays, and carries its own 64-bit AppCRC per channel.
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

    ''' <summary>
    ''' One record on file is 50 bytes: chan, mask, packed, nomenclature and filter_time as five
    ''' UInt16, then 9 label bytes, 1 extension byte and 30 ident bytes.
    ''' </summary>
    Public Structure IND_DIG_CHANNELS
        Public chan As UShort
        Public mask As UShort
        ''' <summary>
        ''' packedBits is a Bits overlay, so its norm_bits and packed members read and write the
        ''' same 16 bits.
        ''' </summary>
        Public packedBits As Bits
        Public nomenclature As UShort
        Public filter_time As UShort
        ''' <summary>
        ''' To match the 50-byte record described above, glabel needs 9 elements and ident needs 30.
        ''' In VB that means ReDim bounds of 8 and 29.
        ''' </summary>
        Public glabel() As Char
        Public glabel_extension As Char
        Public ident() As Char
    End Structure

    ''' <summary>
    ''' In this Byte-based form of _sigrec, flags, pwr_flags and IV_pair shrink from UShort to Byte.
    ''' Values above 255 in a _sigrec cannot be carried into it unchanged.
    ''' </summary>
    Public Structure _sigrecW
        Public chanl As UShort
        Public flags As Byte
        Public pwr_flags As Byte
        Public glable() As Byte
        Public IV_pair As Byte
        Public vdata As _vdataW
        Public ident() As Byte
    End Structure

    Public Structure _sigrec
        Public chanl As UShort
        Public flags As UShort
        Public pwr_flags As UShort
        Public glable() As Char
        Public IV_pair As UShort
        Public vdata As _vdata
        Public ident() As Char
    End Structure

    Public Structure _oData
        Public ccnt As UShort
        Public rate As UShort
        Public pfcnt As UShort
        Public lkcnt As UShort
        Public chan() As UShort
    End Structure

    Public Structure _vdata
        <Runtime.InteropServices.FieldOffset(0)> Public dstat As _dstat
        <Runtime.InteropServices.FieldOffset(6)> Public asets As _asets
    End Structure

    Public Structure _vdataW
        <Runtime.InteropServices.FieldOffset(0)> Public dstat As _dstat
        <Runtime.InteropServices.FieldOffset(6)> Public asets As _asetsW
    End Structure

    Public Structure _dstat
        Public state As UShort  'since this accounts for 6 bytes out of 13
    End Structure

    ''' <summary>
    ''' lng overlays the other two fields: real occupies bytes 0–1 and imag bytes 2–3. On
    ''' little-endian hardware lng = imag × 65536 + (real And &amp;HFFFF), so real 1 and imag 2 give
    ''' lng 131073.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure cplx
        <Runtime.InteropServices.FieldOffset(0)> Public lng As Integer       '4 bytes
        <Runtime.InteropServices.FieldOffset(0)> Public real As Short
        <Runtime.InteropServices.FieldOffset(2)> Public imag As Short
    End Structure

    Public Structure _asets
        Public secondary As Single
        Public second As UShort ' 14 - 15
        Public primary As UShort 'if digi/analog  this is channel integer
        'that the caculations are based on  16 - 17
        Public calib As Single
        Public gunits() As Char
    End Structure

    Public Structure _asetsW
        Public secondary As Single
        Public second As Byte ' 14 - 15
        Public prime As Byte 'if digi/analog  this is channel integer
        'that the caculations are based on  16 - 17
        Public calib As Single
        Public gunits() As Byte
    End Structure

    ''' <summary>
    ''' complex has the same field order as cplx but no overlay, so it keeps real and imag with no
    ''' combined 32-bit view.
    ''' </summary>
    Public Structure complex
        Public real As Short
        Public imag As Short
    End Structure

    ''' <summary>
    ''' Each converter places two types at offset 0, so the structure is as large as its wider
    ''' field. Writing one field and reading the other returns the stored bytes reinterpreted, with
    ''' no rounding or range check. On little-endian hardware a narrower field sees the low-order
    ''' bytes of a wider one.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Double2IntegerConverter
        <Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure UInt2IntegerConverter
        <Runtime.InteropServices.FieldOffset(0)> Public UIntValue As UInteger
        <Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Double2ULongConverter
        <Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <Runtime.InteropServices.FieldOffset(0)> Public ULongValue As ULong
    End Structure

    ''' <summary>
    ''' LSWValue overlays bytes 0–1 and MSBValue bytes 2–3 of the 32-bit Integer ULongValue. For
    ''' example, &amp;H12345678 splits into &amp;H5678 and &amp;H1234.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure UInt2uShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public ULongValue As Integer
        <Runtime.InteropServices.FieldOffset(0)> Public LSWValue As UShort
        <Runtime.InteropServices.FieldOffset(2)> Public MSBValue As UShort
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure ULong2IntegerConverter
        <Runtime.InteropServices.FieldOffset(0)> Public ULongValue As ULong
        <Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
    End Structure

    ''' <summary>
    ''' MSBValue sits at offset 0, the first byte of UShortValue, which on little-endian hardware is
    ''' the low-order byte. &amp;H1234 reads back as &amp;H34.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Ushort2ByteConverter
        <Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
        <Runtime.InteropServices.FieldOffset(0)> Public MSBValue As Byte
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Double2ShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Double2UShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Single2UshortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <Runtime.InteropServices.FieldOffset(0)> Public UshortValue As UShort
    End Structure
    ''' <summary>
    ''' The structure is 8 bytes and SingleValue fills only the first 4. After New the other 4 stay
    ''' zero, so LongValue reads the float's bit pattern as a non-negative number.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Single2LongConverter
        <Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <Runtime.InteropServices.FieldOffset(0)> Public LongValue As Long
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Single2ShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Integer2ShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
        <Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure UShot2ShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public ShortValue As Short
        <Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Ushort2DoubleConverter
        <Runtime.InteropServices.FieldOffset(0)> Public UshortValue As UShort
        <Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Long2UShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public LongValue As Long
        <Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Integer2UShortConverter
        <Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
        <Runtime.InteropServices.FieldOffset(0)> Public UShortValue As UShort
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Integer2ByteConverter
        <Runtime.InteropServices.FieldOffset(0)> Public IntegerValue As Integer
        <Runtime.InteropServices.FieldOffset(0)> Public ByteValue As Byte
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Single2DoubleConverter
        <Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
        <Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Double2SingleConverter
        <Runtime.InteropServices.FieldOffset(0)> Public DoubleValue As Double
        <Runtime.InteropServices.FieldOffset(0)> Public SingleValue As Single
    End Structure


    ''' <summary>
    ''' _flags and _flagsW hold identical Byte members, one whole Byte per flag. They are in the
    ''' same order as the bit-position constants trig_srch through trip4zero below.
    ''' </summary>
    Public Structure _flags
        Public trig_srch As Byte
        Public julian As Byte
        Public bios_print As Byte
        Public word_a2d As Byte
        Public yy_mm_dd As Byte
        Public use_lpt2 As Byte
        Public use_lpt3 As Byte
        Public trip4zero As Byte
    End Structure
    Public Structure _flagsW
        Public trig_srch As Byte
        Public julian As Byte
        Public bios_print As Byte
        Public word_a2d As Byte
        Public yy_mm_dd As Byte
        Public use_lpt2 As Byte
        Public use_lpt3 As Byte
        Public trip4zero As Byte
    End Structure
    Public Structure _flag
        Public julian As Byte
        Public yy_mm_dd As Byte
        Public trip4zero As Byte
    End Structure


    ''' <summary>
    ''' These are bit positions 0 to 7 within a flag byte, in _flags field order. As the offset
    ''' argument of the GetBits helpers each one selects a flag: GetBitsAsByte(&amp;H12, yy_mm_dd,
    ''' 1) shifts &amp;H12 right by 4 to get 1, then masks with 1, so yy_mm_dd reads as set.
    ''' </summary>
    Public Const trig_srch As Byte = 0
    Public Const julian As Byte = 1
    Public Const bios_print As Byte = 2
    Public Const word_a2d As Byte = 3
    Public Const yy_mm_dd As Byte = 4
    Public Const use_lpt2 As Byte = 5
    Public Const use_lpt3 As Byte = 6
    Public Const trip4zero As Byte = 7
    Public Const reservedbits As Byte = 8
    Public Const COUNTER As Integer = 2

    Public a_copy_of_CurrentRecordNameDate As String

    ''' <summary>
    ''' The two TCF records differ only in recorder, which is RecorderStructW in one and
    ''' RecorderStruct in the other. dsp, pseg1, pseg2 and crc_sum have the same types in both.
    ''' </summary>
    Public TcfWriteData As tcf_structureW
    Public TCF As tcf_structure
    Public msec_per_buff As Single

    Public FltDegLocs As FltDsegStr
    Public hardware As TcfBoardInfo
    Public TestStruct As DisPat
    Public FrqDegLocs As FrqDsegStr
    Public ImpDegLocs As ImpDsegStr
    ''' <summary>
    ''' Mdpm is a dynamic array of MyDPM, and each element holds nine more dynamic arrays. Both
    ''' levels start as Nothing and must be allocated before use.
    ''' </summary>
    Public Mdpm() As MyDPM
    Public flt_freq_data As FreqData
    Public realcomplex As complex
    Public wrds As cplx
    Public trigno_ptr As Trigno
    Public imp_voltage_ptr As ImpVolts
    Public ImprtAmperage As ImpAmperage
    Public imp_amperage_ptr As ImpAmperage
    Public frq_svolts_ptr As FrqVolts
    Public Digit As Digits
    Public amp1 As Amps_1
    Public avolts_1 As Volts_1
    Public avolts_1x As volts_1x

    Public Amp3 As Amps_3
    Public avolts_3 As volts_3
    Public DcxVolt As dcx_volts

    ''' <summary>
    ''' ANALOGMASK (1) and COUNT_SIG (2) are separate bits, so both can be tested in one UShort with
    ''' And.
    ''' </summary>
    Public Const ANALOGMASK As UShort = 1
    Public Const COUNT_SIG As UShort = 2
    Public Const _ALL_ANALOGS_ As Short = 4
    ''' <summary>
    ''' _NORMAL_STATE_ through extra_bits are consecutive Short codes 0 to 5, so range checks on
    ''' them depend on that order.
    ''' </summary>
    Public Const _NORMAL_STATE_ As Short = 0
    Public Const n_to_a As Short = 1 ' nominal to abnormal
    Public Const change As Short = 2  'any change
    Public Const level As Short = 3 ' relative increase or decrease
    Public Const invert_nomenclature As Short = 4  'relative increase or decrease
    Public Const extra_bits As Short = 5


    ''' <summary>
    ''' The two arrays are parallel by index and start as Nothing. They need the same length so that
    ''' an index valid in one is valid in the other.
    ''' </summary>
    Public Structure TcfBoardInfo
        Public extraLongSegment() As Boolean
        Public BoardProgramType() As Byte
    End Structure

    ''' <summary>
    ''' The nine arrays are parallel, so an entry is complete only when the same index exists in
    ''' every array. Any resize has to be applied to all nine.
    ''' </summary>
    Public Structure MyDPM
        Public ChannelId() As UShort
        Public DigChannelId() As UShort
        Public SigrecIndex() As Short
        Public DigrecIndex() As Short
        Public FolderIndex() As Short
        Public ChannelType() As Short
        Public PosnInTypeOrder() As Short
        Public TriggerType() As Short
        Public TriggerSubType() As Short
    End Structure

    ''' <summary>
    ''' This working store for one channel's calibration and Fourier analysis holds inputs, a sample
    ''' buffer and result arrays. As a class it is reached by reference, so changes made through CC
    ''' are seen by every caller.
    ''' </summary>
    Public Class CalibChannel
    ' lots of memory available
        Public cancel_button As Boolean
        Public ok_button As Boolean
        Public do_it_again_flag As Short
        Public automatic_processing As Boolean
        Public Primary As UInteger
        Public Secondary As UInteger
        Public Calib As Double
        Public Secondarycalib As Double
        Public Buff_offset As Short
        ''' <summary>
        ''' F has bound 2000, giving 2001 samples at indices 0 to 2000. A Short can hold that count
        ''' in Num_data_points.
        ''' </summary>
        Public F(2000) As Short
        Public P1 As Short, P2 As Short, P3 As Short, Q1 As Short, Q2 As Short, Q3 As Short
        'fft(groupFourier)
        Public Num_data_points As Short
        Public Max_harmonic As Short, Scan_width As Short
        ''' <summary>
        ''' These are thirteen Double arrays of bound 2, each with three entries at indices 0 to 2.
        ''' </summary>
        Public W(2), CC(2), R(2), Y(2), T(2), X(2), N(2), BB(2), S(2), Z(2), M(2), AA(2), V(2) As Double
        Public U0(3, 2) As Double
        Public U1(3, 16, 2) As Double
        ''' <summary>
        ''' U2 holds 4 × 17 × 79 × 3 = 16,116 Doubles (about 129 KB), allocated when each
        ''' CalibChannel is created. Its third bound of 78 ties it to HARM_LIMIT, like the other
        ''' harmonic arrays.
        ''' </summary>
        Public U2(3, 16, 78, 2) As Double
        ''' <summary>
        ''' C_term is 79 rows by 3 columns. Combined_c_term and Percent have one entry per harmonic
        ''' index 0 to 78.
        ''' </summary>
        Public C_term(78, 2) As Double
        Public Combined_c_term(78) As Double ' a + bj
        Public Percent(78) As Double
        Public Trms As Double, Distortion As Double, Dcbias As Double                    'eu factor
        ''' <summary>
        ''' Each of these three arrays has 79 entries, one per harmonic index. Phase angles computed
        ''' in radians become degrees through DEGPERRAD.
        ''' </summary>
        Public Sum_of_squares(78) As Double, Sum_total_rms_upto(78) As Double, Phase_angle(78) As Double ' degrees
        Public Sum_nonfund_coeff_squared As Double 'dc, harm or whatever
        Public Eu_factor As Double

    End Class

    ''' <summary>
    ''' CC is created once when the module loads. Nothing shown here clears its fields, so values
    ''' left from one channel stay until overwritten.
    ''' </summary>
    Public CC As New CalibChannel
    ''' <summary>
    ''' CCalibDoc groups the IRIG-B decoding state (irig_ fields), the pd_ scan positions and
    ''' counters, and several buffers in one object. It is shared through the single cdoc instance
    ''' below.
    ''' </summary>
    Public Class CCalibDoc
        Public irig_index As Integer
        Public irig_width As Integer
        Public irig_state As Integer
        Public irig_zero As Integer
        Public irig_one As Integer
        Public irig_good As Integer
        Public irig_shifts As Integer
        Public irig_sec As Integer
        Public irig_days As Integer
        Public irig_hrs As Integer
        Public irig_min As Integer
        Public pd_top_rec As Long
        Public pd_middle_rec As Long
        Public pd_d_rec As Long
        Public pd_xpnded_top As Long
        Public pd_xpnded_mid As Long
        Public pd_xpnded_end As Long
        Public pd_r_min As Long
        Public pd_r_max As Long
        Public pd_time_rec As Long
        ''' <summary>
        ''' auto_tra has 81 entries, at indices 0 to 80.
        ''' </summary>
        Public auto_tra(80) As Integer
        Public num_auto As Integer  ' stat 0 for the auto tra
        ''' <summary>
        ''' irig has 11 entries, buf 257 bytes and timecode_date_str 21 characters, because VB
        ''' bounds are inclusive.
        ''' </summary>
        Public irig(10) As UInteger
        Public trig_search As UInteger
        Public buf(256) As Byte
        Public timecode_date_str(20) As Char ' used in the status bar
        Public pd_stretch As Integer
        Public pd_compress As Integer
        Public pd_cancel_pgdn As Integer
        Public pd_top_r_num As UInteger
        Public pd_mid_r_num As UInteger
        Public pd_r_num As UInteger
        Public pd_r_rate As UInteger
        Public pd_d_time As Single
        Public pd_scans_n_mil As Single
        Public irig_leading_edge As Long
        Public irig_last_data As Char ' either 1 or 0
    End Class


    ''' <summary>
    ''' cdoc is created once at module load and shared by reference, like CC.
    ''' </summary>
    Public cdoc As New CCalibDoc

    Public Structure OnePhase
        Public Flt_Code As UShort
        Public Value As complex
    End Structure

    ''' <summary>
    ''' The phases are declared C, B, A, so any byte-level read or write of this structure must
    ''' follow that order. The zero and negative sequences are Glitch records, while pos_seq is a
    ''' plain complex.
    ''' </summary>
    Public Structure three_phase
        Public flt_code As UShort
        Public phaseC As complex
        Public phaseB As complex
        Public phaseA As complex
        Public seq_zer As Glitch
        Public seq_neg As Glitch
        Public pos_seq As complex
    End Structure

    ''' <summary>
    ''' A Glitch pairs a signed level with a FastCount (base and count).
    ''' </summary>
    Public Structure Glitch
        Public level As Short
        Public Count As FastCount
    End Structure

    Public Structure Doamps
        Public highi As Glitch
    End Structure

    ''' <summary>
    ''' do_voltsx below keeps a subset of these members, leaving out dv_accum21, dv_accum22, dv_band
    ''' and dv_count. Converting do_volts to it drops those four.
    ''' </summary>
    Public Structure do_volts
        Public dv_factor As Short
        Public deadvolts As Short
        Public dv_accum11 As UShort
        Public dv_accum12 As UShort
        Public dv_accum21 As UShort
        Public dv_accum22 As UShort
        Public dv_band As UShort
        Public Vact As FastCount
        Public dv_count As SlowCount
        Public low_volt As Short
        Public low_count As FastCount
        Public hi_volt As Short     ' not required, or used
    End Structure
    Public Structure do_voltsx
        Public dv_factor As Short
        Public deadvolts As Short
        Public dv_accum11 As UShort
        Public dv_accum12 As UShort
        Public Vact As FastCount
        Public low_volt As Short
        Public low_count As FastCount
        Public hi_volt As Short     ' not required, or used
    End Structure

    ''' <summary>
    ''' dcx_volts pairs a low and a high Glitch limit with the DCx code, factor and value words.
    ''' </summary>
    Public Structure dcx_volts
        Public DCxflt_code As UShort
        Public DCxfct As UShort
        Public DCxvalue11 As UShort
        Public DCxvalue12 As UShort
        Public DCxlow As Glitch
        Public DCxhigh As Glitch
    End Structure

    ''' <summary>
    ''' ImpAmperage embeds this four-UShort record as its last member, TrigStuff.
    ''' </summary>
    Public Structure Trigno
        Public Cosine As UShort
        Public Sine As UShort
        Public MinVolt As UShort
        Public MinAmps As UShort
    End Structure

    ''' <summary>
    ''' RecorderStructW below matches this record except that station_name, label and phone are Byte
    ''' arrays there and Char arrays here. All three start as Nothing.
    ''' </summary>
    Public Structure RecorderStruct
        Public dummy2() As Byte
        Public dummy3 As Byte
        Public call_and_time As Byte
        Public portspeeds As Byte   ' format parity  baud rate
        Public floppy As Byte   ' format parity  baud rate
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
        Public portspeeds As Byte   ' format parity  baud rate
        Public floppy As Byte
        Public memory_limit As UShort
        Public overwrite_mask As UShort
        Public station_name() As Byte
        Public label() As Byte
        Public phone() As Byte
        Public modem_type As Byte
        Public overview_compression As Byte
        Public overview_set As Short ' total number of compressed overview and written points so files can be read in piecemeal
        Public irigb As IRIG_B
    End Structure

    ''' <summary>
    ''' Both TCF forms share this per-board record. dcm_prog, fillers, xseg, dseg and gseg are
    ''' dynamic arrays that need sizing before use, and info is the overlay defined by _INFO.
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
    ''' one, two and three start at the same byte. Writing two.SpeedLSW overwrites one.dummy1 and
    ''' one.jumper, and two.SpeedMSB shares the byte of one.packFactor. _THREE has the same layout
    ''' as _TWO, so three reads back exactly what two holds.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure _INFO
        <Runtime.InteropServices.FieldOffset(0)> Public one As _ONE
        <Runtime.InteropServices.FieldOffset(0)> Public two As _TWO
        <Runtime.InteropServices.FieldOffset(0)> Public three As _THREE
    End Structure

    Public Structure _ONE
        Public dummy1 As Byte
        Public jumper As Byte
        Public packFactor As Byte
    End Structure

    Public Structure _TWO
        Public SpeedLSW As UShort
        Public SpeedMSB As Byte
    End Structure

    Public Structure _THREE
        Public SpeedLSW As UShort
        Public SpeedMSB As Byte
    End Structure


    Public Structure IRIG_B
        Public ost As Byte
        Public msk As Byte
        Public rte As Short
    End Structure


    Public Structure FastCount
        Public Fbase As UShort
        Public Fcount As UShort
    End Structure

    ''' <summary>
    ''' SlowCount extends the FastCount pattern of a base and a count with a third UShort, ShySter.
    ''' </summary>
    Public Structure SlowCount
        Public Sbase As UShort
        Public Scount As UShort
        Public ShySter As UShort
    End Structure

    ''' <summary>
    ''' zdigits, xdigits and Digits share a common leading sequence of fields (Dflt_Code, Normals,
    ''' then Ostate, Ab_Chg and Any_Chg). Each longer record adds members after those of the shorter
    ''' one, so the shorter records match the start of the longer.
    ''' </summary>
    Public Structure zdigits
        Public Dflt_Code As UShort
        Public Normals As UShort
    End Structure

    Public Structure xdigits
        Public Dflt_Code As UShort
        Public Normals As UShort
        Public Ostate As UShort
        Public Ab_Chg As UShort
        Public Any_Chg As UShort
    End Structure

    Public Structure Digits
        Public Dflt_Code As UShort
        Public Normals As UShort
        Public Ostate As UShort
        Public Ab_Chg As UShort
        Public Any_Chg As UShort
        Public Bad_State As UShort
        Public Dig_Count As FastCount
    End Structure

    Public Structure DisPat
        Public DataBase As UShort
        Public Action As UShort
    End Structure

    ''' <summary>
    ''' Dispatx begins with a full DisPat record, then adds block coordinates and two limits.
    ''' </summary>
    Public Structure Dispatx
        Public Dispatx1 As DisPat
        Public BlockX As UShort
        Public BlockY As UShort
        Public OpLim0 As UShort
        Public OpLim As UShort
    End Structure

    ''' <summary>
    ''' Every member is one UShort, so in sequential layout the 27 members occupy 54 bytes in
    ''' declaration order. Inserting or reordering a member shifts every later one.
    ''' </summary>
    Public Structure FrqDsegStr
        Public SIGN As UShort
        Public FFAULT As UShort
        Public ZERO As UShort
        Public FFF0 As UShort
        Public ALL_ONES As UShort
        Public INDATA As UShort
        Public COS As UShort
        Public VOLTS As UShort
        Public SEQR As UShort
        Public SEQI As UShort
        Public Crr As UShort
        Public Cri As UShort
        Public Crd As UShort
        Public Cir As UShort
        Public Cii As UShort
        Public Cid As UShort
        Public COSLIM As UShort
        Public FREQ0 As UShort
        Public FREQ_SHIFT As UShort
        Public FREQ_UP As UShort
        Public FREQ_DOWN As UShort
        Public Waste2 As UShort
        Public Vfct2 As UShort
        Public VUP As UShort
        Public VDN As UShort
        Public ATD_Bias As UShort
        Public DELTA_UP As UShort
    End Structure

    ''' <summary>
    ''' FreqData mixes plain UShort values with nested FastCount, complex and Glitch records. Its
    ''' size and order therefore follow those nested layouts.
    ''' </summary>
    Public Structure FreqData
        Public FfltCode As UShort
        Public NewValue As UShort
        Public DeadFreq As Short
        Public Fact As FastCount
        Public OldValue As complex
        Public OldFreq11 As UShort
        Public OldFreq12 As UShort
        Public Flimit As Glitch
    End Structure

    Public Structure FrqVolts
        Public SVolts1 As OnePhase
        Public DvFct As UShort
        Public OurValue As UShort
        Public ZeroVolts As UShort
        Public FirstDv As UShort
        Public FirstDv2 As UShort
        Public SecondDv As UShort
        Public SecondDv2 As UShort
        Public DvBand As UShort
        Public DvCount As SlowCount
        Public OldValue As complex
        Public FreqFact As UShort
        Public Freq0 As UShort
        Public Freq02 As UShort
        Public Freq1 As UShort
        Public Freq11 As UShort
        Public Freq2 As UShort
        Public Freq12 As UShort
        Public FreqLim As UShort
        Public SlowFreq As UShort
        Public SlowCnt As SlowCount
        Public FastFct As UShort
        Public OnlyFast As UShort
        Public OnlyFast2 As UShort
        Public FastFreq As UShort
        Public FastCnt As FastCount
    End Structure

    ''' <summary>
    ''' FltDsegStr has 30 UShort members (60 bytes in declaration order). It shares several names
    ''' with FrqDsegStr and ImpDsegStr, but the positions of those names differ between the three.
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
    ''' ImpAmperage stores three SlowCount records, for the Y, power and vars groups, each after its
    ''' value and limit words. It ends with an embedded Trigno.
    ''' </summary>
    Public Structure ImpAmperage
        Public Findv As UShort
        Public Findt As UShort
        Public Lvalue As complex
        Public Yr As UShort
        Public Yr2 As UShort
        Public Yi As UShort
        Public Yi2 As UShort
        Public Yband1 As Short
        Public Yband2 As Short
        Public YCount As SlowCount
        Public Power As UShort
        Public Power2 As UShort
        Public Plim As UShort
        Public PCount As SlowCount
        Public Vars As UShort
        Public Vars2 As UShort
        Public Vlim As UShort
        Public VCount As SlowCount
        Public TrigStuff As Trigno
    End Structure

    ''' <summary>
    ''' ImpDsegStr has 27 UShort members, 54 bytes in declaration order.
    ''' </summary>
    Public Structure ImpDsegStr
        Public ZERO As UShort
        Public ALL_ONES As UShort
        Public ON_MASL As UShort
        Public BIG_Y As UShort
        Public SIGN As UShort
        Public FFF0 As UShort
        Public Crr As UShort
        Public Cri As UShort
        Public Crd As UShort
        Public Cir As UShort
        Public Cii As UShort
        Public Cid As UShort
        Public VOLTS As UShort
        Public SEQR As UShort
        Public SEQI As UShort
        Public TEMP As UShort
        Public IFAULT As UShort
        Public uPower As UShort
        Public uImped As UShort
        Public PDN As UShort
        Public PUP As UShort
        Public YDN As UShort
        Public YUP As UShort
        Public POWERUP As UShort
        Public IMPEDDOWN As UShort
        Public IWRITE As UShort
        Public ATD_Bias As UShort
    End Structure

    Public Structure ImpVolts
        Public Vr As UShort
        Public Vi As UShort
    End Structure

    ''' <summary>
    ''' Full scale is 32768 counts, so a reading of 16384 is half scale and 8192 a quarter. Being
    ''' Public and not Const, both this and f32 can be reassigned at run time.
    ''' </summary>
    Public f32k As Double = 32768          ' 32768 is full scale
    ' variable scale floats using 32k as relative factor
    Public f32 As Double = 32768


        ''' <summary>
        ''' dataDescriptor is the Char-based descriptor instance. Its arrays, like those of
        ''' WriteData, are Nothing until allocated.
        ''' </summary>
        Public dataDescriptor As _Data_Descriptor

    Public Structure _Data_DescriptorW
        Public o_data As _oDataW
        Public sigrec() As _sigrecW
        Public tdata() As GRAPHW
        Public oddcrap As odd_crapW
        Public digitalchannel() As IND_DIG_CHANNELSW
    End Structure

    ''' <summary>
    ''' Unlike the W form, this descriptor carries graphname and a single Integer AppCRC for the
    ''' whole descriptor. The W form instead stores a Long AppCRC inside each digital channel.
    ''' </summary>
    Public Structure _Data_Descriptor
        Public o_data As _oData
        Public sigrec() As _sigrec
        Public graphname As GRAPH_NAMES
        Public tdata() As GRAPH
        Public oddcrap As odd_crap
        Public digitalchannel() As IND_DIG_CHANNELS
        Public AppCRC As Integer
    End Structure


    ''' <summary>
    ''' norm_bits and packed are two names for the same 16 bits, so setting either changes both.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> Public Structure Bits
        <Runtime.InteropServices.FieldOffset(0)> Public norm_bits As UShort
        <Runtime.InteropServices.FieldOffset(0)> Public packed As UShort
    End Structure


    Public Structure Amps_1
        Public amps_one As OnePhase
        Public i1test As Doamps
    End Structure

    Public Structure Volts_1
        Public volts_one As OnePhase
        Public v1test As do_volts
    End Structure
    ''' <summary>
    ''' The x variants pair the same phase data with the shorter do_voltsx test record in place of
    ''' do_volts.
    ''' </summary>
    Public Structure volts_1x
        Public volts_one As OnePhase
        Public v1test As do_voltsx
    End Structure

    Public Structure Amps_3
        Public amps_three As three_phase
        Public i3test As Doamps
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
    ''' The table holds cumulative days before each month in a 366-day year, with a final entry of
    ''' 366. A day number n falls in month m when findmonth(m-1) &lt; n &lt;= findmonth(m), so n =
    ''' 45 lies between 31 and 60, giving February, day 45 − 31 = 14.
    ''' </summary>
    Public findmonth() As UInteger = {0, 31, 60, 91, 121, 152, 182, 213, 244, 274, 305, 335, 366}
    Public k As Integer = 0
    Public d As Integer = 0



#Region "VB Helper Conversions"
    ''' <summary>
    ''' Shifts b right by offset And 7, then masks with 2^count − 1. For example, b = &amp;HB4,
    ''' offset 2, count 3 gives &amp;H2D And 7 = 5, and offset 10 gives the same result. IIf
    ''' evaluates both branches, but when count is 0 or negative the result is 0.
    ''' </summary>
    Public Function GetBitsAsUShort(ByVal b As Byte, offset As Short, count As Short) As UShort
        Return IIf(count > 0, ((b >> (CInt(offset) And &H7)) And (2 ^ count - 1)), 0)
    End Function
    ''' <summary>
    ''' This does the same computation as GetBitsAsUShort, and it also returns a UShort.
    ''' </summary>
    Public Function GetBitsAsUInteger(ByVal b As Byte, offset As Short, count As Short) As UShort
        Return IIf(count > 0, ((b >> (CInt(offset) And &H7)) And (2 ^ count - 1)), 0)
    End Function

    ''' <summary>
    ''' The Double mask makes the And run on Long values. The shifted source is a Byte, so the
    ''' result never exceeds 255, and counts above 8 return all the shifted bits.
    ''' </summary>
    Public Function GetBitsAsByte(ByVal b As Byte, offset As Short, count As Short) As Byte
        Return IIf(count > 0, ((b >> (CInt(offset) And &H7)) And (2 ^ count - 1)), 0)
    End Function

#Region "Convertions of different types"

    ''' <summary>
    ''' The 16 bits are reinterpreted as signed, without the OverflowException that CShort would
    ''' raise. 65535 gives −1 and 32768 gives −32768, while 0 to 32767 come back unchanged.
    ''' </summary>
    Public Function UShort2Short(source As UShort) As Short
        Dim converter As New UShot2ShortConverter()
        converter.UShortValue = source
        Return converter.ShortValue
    End Function

    ''' <summary>
    ''' Reinterprets the bits as unsigned: −1 gives 65535 and −32768 gives 32768.
    ''' </summary>
    Public Function Short2UShort(source As Short) As UShort
        Dim converter As New UShot2ShortConverter()
        converter.ShortValue = source
        Return converter.UShortValue
    End Function

    ''' <summary>
    ''' &amp;H12345678 gives &amp;H5678 when isLow is True and &amp;H1234 when it is False, while −1
    ''' gives 65535 for either half. IIf returns Object, which is converted back to UShort on
    ''' return.
    ''' </summary>
    Public Function UInt2uShort(source As Integer, isLow As Boolean) As UShort
        Dim converter As New UInt2uShortConverter()
        converter.ULongValue = source
        Return IIf(isLow, converter.LSWValue, converter.MSBValue)
    End Function

    ''' <summary>
    ''' Returns the byte stored first, which on little-endian hardware is the low byte. &amp;H1234
    ''' gives &amp;H34 and 255 gives 255.
    ''' </summary>
    Public Function Ushort2Byte(source As UShort) As Byte
        Dim converter As New Ushort2ByteConverter()
        converter.UShortValue = source
        Return converter.MSBValue
    End Function

    ''' <summary>
    ''' Returns the lowest two bytes of the Double's stored bit pattern. The numeric value is not
    ''' rounded or range-checked.
    ''' </summary>
    Public Function Double2UShort(source As Double) As UShort
        Dim converter As New Double2UShortConverter()
        converter.DoubleValue = source
        Return converter.UShortValue
    End Function

    ''' <summary>
    ''' Reads the first two bytes of the Double's bit pattern as a signed Short.
    ''' </summary>
    Public Function Double2Short(source As Double) As Short
        Dim converter As New Double2ShortConverter()
        converter.DoubleValue = source
        Return converter.ShortValue
    End Function

    ''' <summary>
    ''' Reads the first four bytes of the Double's bit pattern as a signed Integer.
    ''' </summary>
    Public Function Double2Integer(source As Double) As Integer
        Dim converter As New Double2IntegerConverter()
        converter.DoubleValue = source
        Return converter.IntegerValue
    End Function

    ''' <summary>
    ''' Returns the Double's whole 64-bit pattern, so 1.0 gives &amp;H3FF0000000000000 and −0.0
    ''' gives &amp;H8000000000000000.
    ''' </summary>
    Public Function Double2ULong(source As Double) As ULong
        Dim converter As New Double2ULongConverter()
        converter.DoubleValue = source
        Return converter.ULongValue
    End Function

    ''' <summary>
    ''' Returns the lowest two bytes of the Single's 32-bit pattern.
    ''' </summary>
    Public Function Single2Ushort(source As Single) As UShort
        Dim converter As New Single2UshortConverter()
        converter.SingleValue = source
        Return converter.UshortValue
    End Function
    ''' <summary>
    ''' 1.0 gives 1065353216 (&amp;H3F800000). The upper four bytes stay zero, so a negative Single
    ''' still gives a positive Long.
    ''' </summary>
    Public Function Single2Long(source As Single) As Long
        Dim converter As New Single2LongConverter()
        converter.SingleValue = source
        Return converter.LongValue
    End Function

    ''' <summary>
    ''' Reads the first two bytes of the Single's bit pattern as a signed Short.
    ''' </summary>
    Public Function Single2short(source As Single) As Short
        Dim converter As New Single2ShortConverter()
        converter.SingleValue = source
        Return converter.ShortValue
    End Function

    ''' <summary>
    ''' Keeps the low 16 bits as signed: 70000 (&amp;H11170) gives 4464 (&amp;H1170), and −1 stays
    ''' −1.
    ''' </summary>
    Public Function Integer2Short(source As Integer) As Short
        Dim converter As New Integer2ShortConverter()
        converter.IntegerValue = source
        Return converter.ShortValue
    End Function

    ''' <summary>
    ''' The UShort fills only the first two bytes of the zeroed 8-byte structure. The result is the
    ''' Double whose bit pattern holds the source in its lowest 16 bits and zeros above.
    ''' </summary>
    Public Function Ushort2Double(source As UShort) As Double
        Dim converter As New Ushort2DoubleConverter()
        converter.UshortValue = source
        Return converter.DoubleValue
    End Function

    ''' <summary>
    ''' Keeps the low byte: 300 gives 44 and −1 gives 255.
    ''' </summary>
    Public Function Integer2Byte(source As Integer) As Byte
        Dim converter As New Integer2ByteConverter()
        converter.IntegerValue = source
        Return converter.ByteValue
    End Function


    ''' <summary>
    ''' Keeps the low 16 bits: 65537 gives 1 and −2 gives 65534.
    ''' </summary>
    Public Function Long2UShort(source As Long) As UShort
        Dim converter As New Long2UShortConverter()
        converter.LongValue = source
        Return converter.UShortValue
    End Function

    ''' <summary>
    ''' The Single's 32-bit pattern goes into the low four bytes of the Double, and the upper four
    ''' stay zero.
    ''' </summary>
    Public Function Single2Double(source As Single) As Double
        Dim converter As New Single2DoubleConverter()
        converter.SingleValue = source
        Return converter.DoubleValue
    End Function

    ''' <summary>
    ''' Keeps the low 32 bits as signed: &amp;H100000005 gives 5 and &amp;HFFFFFFFF gives −1.
    ''' </summary>
    Public Function ULong2Integer(source As ULong) As Integer
        Dim converter As New ULong2IntegerConverter()
        converter.ULongValue = source
        Return converter.IntegerValue
    End Function

    ''' <summary>
    ''' 4294967295 gives −1 and &amp;H80000000 gives −2147483648. Values up to 2147483647 come back
    ''' unchanged.
    ''' </summary>
    Public Function UInt2Integer(source As UInt32) As Integer
        Dim converter As New UInt2IntegerConverter()
        converter.UIntValue = source
        Return converter.IntegerValue
    End Function


    ''' <summary>
    ''' Reads the first four bytes of the Double's 64-bit pattern as a Single.
    ''' </summary>
    Public Function Double2Single(source As Double) As Single
        Dim converter As New Double2SingleConverter()
        converter.DoubleValue = source
        Return converter.SingleValue
    End Function


    ''' <summary>
    ''' Keeps the low 16 bits: −1 gives 65535 and 65536 gives 0.
    ''' </summary>
    Public Function Integer2UShort(source As Integer) As UShort
        Dim converter As New Integer2UShortConverter()
        converter.IntegerValue = source
        Return converter.UShortValue
    End Function

#End Region

#Region "Find and set a Windows Temp dir for logging"
    ''' <summary>
    ''' logFile starts empty so that SetWinTempDir searches for a folder. After a successful run it
    ''' holds the full log file path.
    ''' </summary>
    Public logFile As String = ""
    ''' <summary>
    ''' These .NET custom date patterns give the day without a leading zero, the abbreviated month
    ''' name in the current culture and a four-digit year. format also adds 24-hour time and a
    ''' trailing space.
    ''' </summary>
    Public format As String = "d-MMM-yyyy   HH:mm:ss "
    Public timeformat As String = "d-MMM-yyyy"
    ''' <summary>
    ''' Returns no value to callers; the result is the path left in logFile. A value already in
    ''' logFile is used as the folder to search instead of looking one up.
    ''' </summary>
    Function SetWinTempDir()
        Try
            ' GetEnvironmentVariable returns Nothing for an unset variable, and VB's = treats
            ' Nothing as equal to "". Each fallback therefore runs only while no folder has been
            ' found.
            If (logFile = "") Then logFile = System.Environment.GetEnvironmentVariable("tmp")
            If (logFile = "") Then logFile = System.Environment.GetEnvironmentVariable("temp")
            If (logFile = "") Then logFile = System.Windows.Forms.Application.CommonAppDataPath()
            Dim filesinDir As String()
            ' Only files directly in that folder that match Polycalb_Net*.log are listed,
            ' including numbered names from earlier runs.
            filesinDir = System.IO.Directory.GetFiles(logFile, "Polycalb_Net*.log", System.IO.SearchOption.TopDirectoryOnly)
            Dim i As Integer
            For i = 0 To filesinDir.Length - 1
                ' Each delete has its own Try, so a locked or read-only file is skipped without
                ' stopping the other deletes or the rest of setup.
                Try
                    System.IO.File.Delete(filesinDir(i))
                Catch e As Exception
                End Try
            Next
            ' logFile now holds the base path without an extension. The candidates below append
            ' either .log or a number followed by .log.
            logFile += "\Polycalb_Net"
            Dim tempFileName As String = logFile + ".log"
            ' A file that survived deletion keeps the plain name taken. Now.ToOADate() is a day
            ' count with the time of day as a fraction, so Mod 100 gives a value below 100 with
            ' many decimals. CStr turns it into text that changes on each pass until a free name
            ' is found.
            While (System.IO.File.Exists(tempFileName))
                tempFileName = logFile + CStr(Now.ToOADate() Mod 100) + ".log"
            End While
            ' logFile becomes a file path only here. If an exception happens earlier, it keeps its
            ' partial value, such as the bare folder or the extensionless base.
            logFile = tempFileName
        Catch ex As Exception
            ' The failure is reported through sw, so sw must already be open for this handler to
            ' work.
            sw.WriteLine(Now.ToString() + ": SetWinTempDir exception: " + ex.Message)
        End Try
    End Function

#End Region

#End Region


End Module
