Option Explicit On

Imports System.Drawing.Drawing2D

'#########################################################################################
'# Declaration and Data structures
'#########################################################################################
''' <summary>
''' Holds the in-memory copy of an SCF file and the shared state around it. sw must be open before
''' ReadScf, WriteScf or SaveSCF runs, because every one of their catch blocks writes to it.
''' </summary>
Partial Module PolycalibDeclarationModule

    Public TMonitorName As String   'this is for using SCF configuration file to setup polycalib

    '=============================== packed bits structure to hold the packed bits
    Structure _pbits
        Dim packed As UInt16
    End Structure

    '========================================= Polycalib data descriptor and structures 
    Public defaultSetup As Boolean
    ''' <summary>
    ''' Decoded view of the file. The fixed part is 8448 sigrec bytes + 264 channel table bytes +
    ''' 10608 graph bytes + 33 oddcrap bytes = 19353 bytes. After that come 50-byte digital records
    ''' and an optional 4-byte CRC.
    ''' </summary>
    Public Structure _Datadescriptor

        '===========polycalib segment
        Dim graphname As _GraphName
        Dim sigrec() As _sigrec         'sig_rec_t sig_rec[NUM_ALL_SIGS];(128) 
        Dim o_data As _ODdatadesc      'odd_data_desc_t o_data;
        Dim tdata() As GRAPH         'tdata 12 t graph_info_t tdata[NUM_GRAPHS];
        Dim oddcrap As _ODDcrap        'oddcrap odd_crap_t oddcrap;
        Dim digitalchannel() As IND_DIG_CHANNELS

        '===========appentid segment
        Dim AppCRC As Integer
    End Structure

    '=========Legacy Graph name

    Public Structure _GraphName
        ''' <summary>
        ''' gname is neither read nor written by ReadScf or WriteScf. ReadScf sets both spares to
        ''' constants that are not taken from the file.
        ''' </summary>
        Dim gname() As String                  '10  m_strings(10),*mstrg,*empty, badflg[MQ+4];
        Dim graphzerospare1 As UInt16           '2  

        Dim graphzerospare2 As UInt16           '2
    End Structure

    Public Structure _ODdatadesc
        ''' <summary>
        ''' On file this is four UInt16 followed by 128 channel words, always, whatever ccnt holds.
        ''' That makes 8 + 256 = 264 bytes.
        ''' </summary>
        Dim ccnt As UInt16           ' number of channels in scf (first byte of channel table) 32
        Dim rate As UInt16
        ' This is sample data rate expected samples per second plus one od/even (*10 though (no saved at *10)
        Dim pfcnt As UInt16   ' this is preframe samples expected  pfcnt*pfact=actual preframe samples*10 (not saved but 1/1/12
        Dim lkcnt As UInt16          '* this is sample data rate expected (not saved with *10) 1/1/12 samples per second
        Dim chan() As UInt16    ' '  (128)     Channel(odd/even) number 
    End Structure

    Public Structure _ODDcrap
        ''' <summary>
        ''' Takes 33 bytes on file. time_high_mark is a single signed byte.
        ''' </summary>
        Dim time_trace As UInt16        ' current point number on chart (not channel time) definde as unsigned short
        Dim time_mask As UInt16         '  this is the graph time base: 5 = 5 minutes
        Dim time_high_mark As SByte     ' most recent marker time
        Dim trip_mask As UInt16         ' particular time marks selected for display on chart (long not char)(UInt16)
        Dim num_trip_markers As Char    ' number of time marks in mask above.
        Dim trip_high As Char           ' number of buttons present on a given front panel (1) RT MODE
        Dim printer_type As Char        ' mode PC type of printer selected  (2)
        Dim printer_mode As Char        ' mode Method of output to the printer (3)
        Dim screen_mode As Byte         ' mode  TERM/PC and B/W color mode (4)
        Dim graph_mode As Char          ' holds which graph is on screen (6)
        Dim upper_info_mode As Byte     ' mode which sub-pages on chart (adc set) 8
        Dim scf_type As Byte            ' Note; Some older scfs do not contain this flag associated with
        Dim active_digitals As UInt16   ' the digital table.  If so...buy your cousin's a raise! (Although
        Dim hrd_pnl As UInt16           ' Begin of small data section of output until cinching yoking in saveodd_tape.c
        Dim hrd_mag As UInt16           '  changing the first hrd_pnl to hrd_pnt 
        Dim hard_graph As UInt16                       '  nobody will notice)
        Dim i_from_end As Byte         ' cinching yoking to be changed to saved_num_scfs, goes with next int 32
        Dim saved_gnum As Byte            ' this is what is surrounded by black scissors for saving scf numbers (33)
        Dim init_qtrs As Byte      ' starting quarters for stretch or compress modes (34)
        Dim last_qtrs As Byte      ' ending quarters for stretch or compress mode 35
        Dim flags As Byte          'sci/eng 100%Yes/No 0line/0box (36)
        Dim reservedbits As Byte
        Dim saved_mag_factor As UInt16
        Dim spare1 As UInt16
    End Structure

    ''' <summary>
    ''' 32 * 512 * 5 = 81920.
    ''' </summary>
    Public Const MAXWORDS As Integer = 32 * 512 * 5
    Public Const MWORDS As Integer = 15360
    Public Const MQ As Integer = 166
    Public Const NUM_ALL_SIGS As Integer = 128
    Public Const NUM_GRAPHS As Integer = 12
    Public Const MAX_SIG As Integer = 3840

    '################################################################################
    '#End of SCF structures***************************************************************

    '===============calstruc portion of SIGREC

    Public Structure calstruc
        Dim asets As adc_settings
    End Structure

    Public Structure adc_settings
        Dim secondary As Single
        Dim second As UInt16
        Dim primary As UInt16
        Dim calib As Single
        Dim gunits() As Char 'm(10)
    End Structure

    'end of calstruc portion
    '==================================================

    Public ERR_Line As Integer
    Public dataArray() As Single
    Public dataArrayCount As Integer

    'the following variables are used for Modules.Math
    Public Structure _calc_step_array
        Dim calc_output_array As Integer
        Dim Param1 As Integer
        Dim param2 As Integer
        Dim Op_Code As Integer
    End Structure

    ''' <summary>
    ''' These bounds are evaluated once, at module start, while Math_max is still 0. So calc_step
    ''' has one element and LocMem two, and assigning Math_max later does not resize them.
    ''' </summary>
    Public calc_step(Math_max) As _calc_step_array

    Public LocMem(Math_max + 1) As Single        'holds for each entry the associated signal type
    Public Math_max As Double   'number of defined calc steps

    Public conversion As Single
    Public user1 As UInt16

    Public Enum WaveType
        Sine
        Square
        Sawtooth
        Tridown
        Triup
    End Enum

    Public MthAxs As Integer

    Public bitmapcount As Integer
    Public boxsize As Integer

    Public helpfileName As String
    Public axesbitmap As Bitmap
    Public axessource As String
    Public maincompoundpath As GraphicsPath
    Public youtFlag As Boolean

    Public Delegate Sub SetTextCallback(ByVal [text] As String)

    Public arrayHeader() As Byte

    '====================SCF RE-Write

    Public Structure calstrucW
        Dim asets As adc_settingsW
    End Structure

    Public Structure adc_settingsW
        Dim secondary As Single
        Dim second As UInt16
        Dim primary As UInt16
        Dim calib As Single
        Dim gunits() As Byte '10 'm(10)
    End Structure

    Public Structure _pbitsW
        Dim packed As Byte
    End Structure

    Public Structure _GraphNameW
        Dim gname() As Byte '10
        Dim graphzerospare1 As UInt16
        Dim graphzerospare2 As UInt16
    End Structure

    '==============================
    Public Structure _ODdatadescW
        Dim ccnt As UInt16
        Dim rate As UInt16
        Dim pfcnt As UInt16
        Dim lkcnt As UInt16

        Dim chan() As UInt16
    End Structure

    Public Structure _datadescW
        Dim sigrec() As _sigrecW
        Dim o_data As _ODdatadescW
        Dim tdata() As GRAPHW
        Dim oddcrap As odd_crapW
        Dim digitalchannel() As IND_DIG_CHANNELSW
    End Structure

    '==================================================
End Module
