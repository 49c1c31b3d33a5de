' Defines the constants and fixed record layouts used when calling TWAIN scanner drivers through
' native interop. TwainCommand is public; every other enum and structure here is Friend and stays
' inside the assembly. The structures use sequential layout with 2-byte packing so their fields
' line up with the native records.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Namespace TwainLib
    ''' <summary>
    ''' [Not] (-1) and Null (0) are distinct values; the brackets let the keyword Not serve as a
    ''' member name.
    ''' </summary>
    Public Enum TwainCommand
        [Not] = -1
        Null = 0
        TransferReady = 1
        CloseRequest = 2
        CloseOk = 3
        DeviceEvent = 4
    End Enum

    ''' <summary>
    ''' Flags: the groups combine bitwise, so Control Or Image gives 3.
    ''' </summary>
    <Flags()> Friend Enum TwDG As Short
        Control = &H1S
        Image = &H2S
        Audio = &H4S
    End Enum

    Friend Enum TwOn As Short
        Array = &H3S
        [Enum] = &H4S
        One = &H5S
        Range = &H6S
        DontCare = -1
    End Enum

    Friend Enum TwType As Short
        Int8 = &H0S
        Int16 = &H1S
        Int32 = &H2S
        UInt8 = &H3S
        UInt16 = &H4S
        UInt32 = &H5S
        [Bool] = &H6S
        Fix32 = &H7S
        Frame = &H8S
        Str32 = &H9S
        Str64 = &HAS
        Str128 = &HBS
        Str255 = &HCS
        Str1024 = &HDS
        Str512 = &HES
    End Enum

    Friend Enum TwRC As Short
        Success = &H0S
        Failure = &H1S
        CheckStatus = &H2S
        Cancel = &H3S
        DSEvent = &H4S
        NotDSEvent = &H5S
        XferDone = &H6S
        EndOfList = &H7S
        InfoNotSupported = &H8S
        DataNotAvailable = &H9S
    End Enum

    Friend Enum TwCC As Short
        Success = 0
        Bummer = 1
        LowMemory = 2
        NoDS = 3
        MaxConnections = 4
        OperationError = 5
        BadCap = 6
        ''' <summary>
        ''' Codes 7 and 8 are not defined here, so casting those values gives unnamed members.
        ''' </summary>
        BadProtocol = 9
        BadValue = 10
        SeqError = 11
        BadDest = 12
        CapUnsupported = 13
        CapBadOperation = 14
        CapSeqError = 15
        Denied = 16
        FileExists = 17
        FileNotFound = 18
        NotEmpty = 19
        PaperJam = 20
        PaperDoubleFeed = 21
        FileWriteError = 22
        CheckDeviceOnline = 23
    End Enum

    ''' <summary>
    ''' Pack:=2 fixes each field's offset; reordering or retyping fields changes what native code
    ''' reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=2)> Friend Structure TwVersion
        Public MajorNum As Short
        Public MinorNum As Short
        Public Language As Short
        Public Country As Short
        ''' <summary>
        ''' Marshalled as a fixed 34-character buffer inside the structure; longer text is cut off
        ''' when passed to native code.
        ''' </summary>
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=34)> _
        Public Info As String
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=2)> Friend Structure TwEvent
        Public EventPtr As IntPtr
        Public Message As Short
    End Structure

    Friend Enum TwCap As Short
        XferCount = &H1S
        ICompression = &H100S
        IPixelType = &H101S
        IUnits = &H102S
        IXferMech = &H103S
    End Enum

End Namespace
