' Declares the managed side of a native library, spapi.dll: structures laid out to match its
' parameter blocks, delegate types for the callbacks it invokes, Declare statements for its
' exported functions, and Integer return codes. Every function except so_CommSetup and
' so_CommSetupIP takes an iCommNo integer as its first argument. The structures that contain fixed
' arrays each have a Constructor method that must run before the structure is passed to a
' function. Results come back three ways: through ByRef arguments, through caller-allocated arrays
' the native side fills, or through delegates it calls. Each function returns an Integer that
' callers compare with OK or the ERR_ constants at the end of the class.
Option Strict On
Option Explicit On
Namespace spapi
''' <summary>
''' Declare statements inside a class are implicitly Shared, so callers use them as URWSPAPI.so_Name
''' without creating an instance. VB structures default to sequential layout, so the marshaler
''' places fields in declaration order. Reordering, adding or resizing a field changes every later
''' offset the native side reads.
''' </summary>
Public Class URWSPAPI
    ''' <summary>
    ''' With default packing, the three leading Byte fields take offsets 0 to 2 and Pointer is
    ''' aligned to offset 4, leaving one padding byte. Length, Truncate and Reserve then fall at 8,
    ''' 9 and 10, and Mask starts at 11.
    ''' </summary>
    Public Structure SelectParameters_T
        Dim Target As Byte 'As Byte
        Dim Action As Byte 'As Byte
        Dim MBank As Byte 'As Byte
        ''' <summary>
        ''' Unsigned types are outside the Common Language Specification, so members that expose
        ''' UShort or UInteger carry this attribute to be excluded from compliance checking.
        ''' </summary>
        <CLSCompliant(False)>
        Dim Pointer As UInteger
        Dim Length As Byte 'As Byte
        Dim Truncate As Byte 'As Byte
        Dim Reserve As Byte 'As Byte
        ''' <summary>
        ''' ByValArray embeds the array inline in the marshaled structure rather than passing a
        ''' pointer. The managed array therefore has to exist and hold exactly SizeConst elements
        ''' when marshaling happens.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Dim Mask() As Byte
        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so their array fields start as
        ''' Nothing. This method must be called explicitly on every instance, including each element
        ''' of an array of structures, before the instance reaches a native call.
        ''' </summary>
        Public Sub Constructor()
            ' ReDim takes an upper bound, so Mask(31) allocates indices 0 to 31, which is 32 bytes
            ' and matches SizeConst:=32. Each Constructor in this class follows the same upper
            ' bound = SizeConst − 1 rule.
            ReDim Mask(31)
        End Sub
    End Structure
    ''' <summary>
    ''' All fields are Byte or Byte arrays, so the marshaled size is 1 + 1 + 2 + 62 + 2 = 68 bytes
    ''' with no padding. Arrays of this type passed to the read functions are copied element by
    ''' element at that 68-byte stride.
    ''' </summary>
    Public Structure TypeCTagID_T
        Dim EPC_Length As Byte 'As Byte
        Dim antenna As Byte 'As Byte
        ' PC
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim PC() As Byte
        ' EPC
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=62)> Dim EPC() As Byte
        ' CRC
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim CRC() As Byte
        ''' <summary>
        ''' All three arrays must be sized here. One array left as Nothing breaks marshaling of the
        ''' whole structure, and of any structure that contains it.
        ''' </summary>
        Public Sub Constructor()
            ReDim PC(1)
            ReDim EPC(61)
            ReDim CRC(1)
        End Sub
    End Structure
    ''' <summary>
    ''' The embedded UII occupies offsets 0 to 67. Because it is all bytes, RSSI lands at the
    ''' 2-aligned offset 68 without padding, for 70 bytes in total.
    ''' </summary>
    Public Structure TypeCTagRssi_T
        Dim UII As TypeCTagID_T ' TagID
        Dim RSSI As Short 'As Short
        ''' <summary>
        ''' A nested structure's arrays are not allocated by the outer structure's declaration, so
        ''' the outer Constructor forwards to the inner one.
        ''' </summary>
        Public Sub Constructor()
            UII.Constructor()
        End Sub
    End Structure
    ''' <summary>
    ''' Length (2 bytes) followed by Data (250 bytes) gives a 252-byte block. Data is always fully
    ''' allocated, whatever Length says is in use.
    ''' </summary>
    Public Structure TagMemoryData_T
        <CLSCompliant(False)>
        Dim Length As UShort
        ' Data[250]
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=250)> Dim Data() As Byte
        ''' <summary>
        ''' Allocates 250 elements (indices 0 to 249) to match SizeConst:=250.
        ''' </summary>
        Public Sub Constructor()
            ReDim Data(249)
        End Sub
    End Structure
    ''' <summary>
    ''' Under default alignment the layout is pass at 0 to 3, UII at 4 to 71, and MB at 72. One
    ''' padding byte follows, SA sits at 74 to 75, and TMD at 76 to 327.
    ''' </summary>
    Public Structure TagReadWrite_T
        ' Pass
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim pass() As Byte
        Dim UII As TypeCTagID_T
        Dim MB As Byte ' Memory bank
        <CLSCompliant(False)>
        Dim SA As UShort ' Start Address
        Dim TMD As TagMemoryData_T
        ''' <summary>
        ''' Allocates pass and then initialises both nested structures. Skipping either nested call
        ''' leaves its arrays Nothing even though pass is allocated.
        ''' </summary>
        Public Sub Constructor()
            ReDim pass(3)
            UII.Constructor()
            TMD.Constructor()
        End Sub
    End Structure
    ''' <summary>
    ''' The structure is passed ByRef to so_ScanRSSI, so the three leading Byte values are sent and
    ''' the 50-byte RSSI array is copied back after the call.
    ''' </summary>
    Public Structure RssiParam_T
        Dim CHS As Byte 'As Byte
        Dim CHE As Byte 'As Byte
        Dim CHB As Byte 'As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Dim RSSI() As Byte
        ''' <summary>
        ''' RSSI must exist before the call, even though it is filled on return, because ByRef
        ''' marshaling copies the structure in both directions.
        ''' </summary>
        Public Sub Constructor()
            ReDim RSSI(49)
        End Sub
    End Structure
    ''' <summary>
    ''' SA and Length are UShort and Data is 64 bytes, giving 2 + 2 + 64 = 68 bytes. The same layout
    ''' serves both so_ReadEEPROM and so_WriteEEPROM.
    ''' </summary>
    Public Structure EEPROMReadWrite_T
        <CLSCompliant(False)>
        Dim SA As UShort ' Start Address
        <CLSCompliant(False)>
        Dim Length As UShort
        ' Data[64]
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=64)> Dim Data() As Byte
        Public Sub Constructor()
            ReDim Data(63)
        End Sub
    End Structure
    ''' <summary>
    ''' This element type is received in arrays by TAGINFO_NOTICE_CALLBACK: antenna and state take
    ''' offsets 0 and 1, and the 68-byte tagID follows.
    ''' </summary>
    Public Structure TypeCTagNotice_T
        Dim antenna As Byte 'As Byte
        Dim state As Byte 'As Byte
        ' UII
        Dim tagID As TypeCTagID_T
        Public Sub Constructor()
            tagID.Constructor()
        End Sub
    End Structure
    ''' <summary>
    ''' The two length bytes sit beside fixed 16-byte and 32-byte buffers, so the totals are 1 + 1 +
    ''' 16 + 1 + 32 = 51 bytes. PIN and BTName are always that size regardless of their length
    ''' fields.
    ''' </summary>
    Public Structure BTSettings_T
        Dim BTType As Byte 'As Byte
        Dim PINLength As Byte 'As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Dim PIN() As Byte
        Dim BTNameLength As Byte
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Dim BTName() As Byte
        Public Sub Constructor()
            ReDim PIN(15)
            ReDim BTName(31)
        End Sub
    End Structure
    ''' <summary>
    ''' A five-byte header: three single bytes and a two-byte length array, with no padding because
    ''' every field is a byte.
    ''' </summary>
    Public Structure SpHeader_T
        Dim preamble As Byte 'As Byte
        Dim MType As Byte 'As Byte
        Dim code As Byte 'As Byte
        ''' <summary>
        ''' The length is held as two separate bytes, so the caller decides how a numeric length is
        ''' split across length(0) and length(1).
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim length() As Byte
        ''' <summary>
        ''' Besides sizing the array, this stamps the preamble byte. A header built without calling
        ''' Constructor carries 0 in that field.
        ''' </summary>
        Public Sub Constructor()
            ReDim length(1)
            preamble = URWSPAPI.PREAMBLE
        End Sub
    End Structure
    ''' <summary>
    ''' The header is 5 bytes and data is 1024 bytes, so each instance marshals as 1029 bytes in
    ''' each direction of so_SpTransmit.
    ''' </summary>
    Public Structure SpMessage_T
        Dim head As SpHeader_T
        ' Data
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1024)> Dim data() As Byte
        ''' <summary>
        ''' data is allocated before the header is initialised. The order does not matter because
        ''' the two touch separate fields, but both calls are required.
        ''' </summary>
        Public Sub Constructor()
            ReDim data(1023)
            head.Constructor()
        End Sub
    End Structure
    ''' <summary>
    ''' The six leading bytes fill offsets 0 to 5, so the UShort length aligns to 6 with no padding.
    ''' The year bytes sit at 8 to 9 and month through msec at 10 to 15, for a 16-byte header.
    ''' </summary>
    Public Structure SoHeader_T
        Dim symbol As Byte 'As Byte
        Dim flag As Byte 'As Byte
        Dim MyAddr As Byte 'As Byte
        Dim PeAddr As Byte 'As Byte
        Dim MsgID As Byte 'As Byte
        Dim optFlag As Byte 'As Byte
        <CLSCompliant(False)>
        Dim length As UShort
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Dim year() As Byte
        Dim month As Byte 'As Byte
        Dim day As Byte 'As Byte
        Dim hour As Byte 'As Byte
        Dim min As Byte 'As Byte
        Dim sec As Byte 'As Byte
        Dim msec As Byte 'As Byte
        ''' <summary>
        ''' Sets the symbol field to the class constant SYMBOL and presets year(0) to &amp;H20.
        ''' year(1) and all the other time fields stay 0 until the caller assigns them.
        ''' </summary>
        Public Sub Constructor()
            ReDim year(1)
            symbol = URWSPAPI.SYMBOL
            year(0) = &H20
        End Sub
    End Structure
    ''' <summary>
    ''' Header plus 1024-byte data marshals as 16 + 1024 = 1040 bytes.
    ''' </summary>
    Public Structure SoMessage_T
        Dim head As SoHeader_T
        ' Data
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1024)> Dim data() As Byte
        ''' <summary>
        ''' Both Send and Recv passed to so_SoTransmit need this call. Recv, too, is marshaled in
        ''' before it is filled.
        ''' </summary>
        Public Sub Constructor()
            ReDim data(1023)
            head.Constructor()
        End Sub
    End Structure
    ''' <summary>
    ''' Layout under default alignment is pass at 0 to 3, UII at 4 to 71, flag at 72, MB at 73, SA
    ''' at 74 to 75, and Length at 76. One padding byte follows, then Mask at 78 to 79, for 80
    ''' bytes.
    ''' </summary>
    Public Structure BlockPermalockParam_T
        ' Pass
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Dim pass() As Byte
        Dim UII As TypeCTagID_T
        Dim flag As Byte ' Read: 0 Lock: 1
        Dim MB As Byte ' Memory bank
        <CLSCompliant(False)>
        Dim SA As UShort ' Start Address
        Dim Length As Byte ' Block count
        <CLSCompliant(False)>
        Dim Mask As UShort ' Block mask pattern
        ''' <summary>
        ''' Only pass and UII hold arrays, so this is all the initialisation the structure needs;
        ''' the scalar fields default to 0.
        ''' </summary>
        Public Sub Constructor()
            ReDim pass(3)
            UII.Constructor()
        End Sub
    End Structure
    ''' <summary>
    ''' Seven Byte fields and no arrays make this blittable, so it needs no Constructor and can be
    ''' passed as soon as it is declared.
    ''' </summary>
    Public Structure QueryParameters_T
        Dim DR As Byte
        Dim M As Byte
        Dim TRext As Byte
        Dim Sel As Byte
        Dim Session As Byte
        Dim Target As Byte
        Dim Q As Byte
    End Structure
    ''' <summary>
    ''' No iCommNo is taken here. The Integer result is either one of the ERR_ codes or a value that
    ''' later calls receive as iCommNo.
    ''' </summary>
    Public Declare Function so_CommSetup Lib "spapi.dll" Alias "so_CommSetup" (ByVal iType As Integer, ByVal iPort As Integer, ByVal lSpeed As Integer) As Integer
    ''' <summary>
    ''' A Declare without Ansi or Unicode marshals String arguments as ANSI, so IPAddress reaches
    ''' the native side as a null-terminated single-byte string.
    ''' </summary>
    Public Declare Function so_CommSetupIP Lib "spapi.dll" Alias "so_CommSetupIP" (ByVal iType As Integer, ByVal IPAddress As String, ByVal iPort As Integer) As Integer
    Public Declare Function so_CommDelete Lib "spapi.dll" Alias "so_CommDelete" (ByVal iCommNo As Integer) As Integer
    ''' <summary>
    ''' Byte arrays are blittable and are pinned during the call, so whatever the native side writes
    ''' into cResult appears directly in the caller's array. The caller must allocate cResult
    ''' beforehand; Length is a Byte, so it can express at most 255.
    ''' </summary>
    Public Declare Function so_GetReaderInformation Lib "spapi.dll" Alias "so_GetReaderInformation" (ByVal iCommNo As Integer, ByVal Arg As Byte, ByVal cResult() As Byte, ByRef Length As Byte) As Integer
    Public Declare Function so_GetSPVersion Lib "spapi.dll" Alias "so_GetSPVersion" (ByVal iCommNo As Integer, ByVal flag As Byte, ByVal cResult() As Byte, ByRef Length As Byte) As Integer
    Public Declare Function so_GetCurrentRegion Lib "spapi.dll" Alias "so_GetCurrentRegion" (ByVal iCommNo As Integer, ByRef cResult As Byte) As Integer
    Public Declare Function so_SetRegion Lib "spapi.dll" Alias "so_SetRegion" (ByVal iCommNo As Integer, ByVal Reg As Byte) As Integer
    ''' <summary>
    ''' Both the get and the set variants pass the structure ByRef and copy it in both directions,
    ''' so Mask must be allocated through Constructor even when only reading.
    ''' </summary>
    Public Declare Function so_GetTypeSelectParameters Lib "spapi.dll" Alias "so_GetTypeSelectParameters" (ByVal iCommNo As Integer, ByRef sParam As SelectParameters_T) As Integer
    Public Declare Function so_SetTypeSelectParameters Lib "spapi.dll" Alias "so_SetTypeSelectParameters" (ByVal iCommNo As Integer, ByRef sParam As SelectParameters_T) As Integer
    Public Declare Function so_GetTypeQueryParameters Lib "spapi.dll" Alias "so_GetTypeQueryParameters" (ByVal iCommNo As Integer, ByRef qParam As QueryParameters_T) As Integer
    Public Declare Function so_SetTypeQueryParameters Lib "spapi.dll" Alias "so_SetTypeQueryParameters" (ByVal iCommNo As Integer, ByRef qParam As QueryParameters_T) As Integer
    ''' <summary>
    ''' TypeCTagID_T contains arrays and is not blittable, so the array is copied into native
    ''' memory. Without In and Out, the filled elements would not be copied back into the caller's
    ''' array, and each element needs Constructor called first.
    ''' </summary>
    Public Declare Function so_ReadTagID_Single Lib "spapi.dll" Alias "so_ReadTagID_Single" (ByVal iCommNo As Integer, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagID() As TypeCTagID_T, ByRef Count As Byte) As Integer
    ''' <summary>
    ''' Optional parameters on a Declare are filled in by the VB compiler at the call site, so the
    ''' native function always receives pattern, as 0 when it is omitted.
    ''' </summary>
    Public Declare Function su_ReadTagID_Single Lib "spapi.dll" Alias "su_ReadTagID_Single" (ByVal iCommNo As Integer, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagID() As TypeCTagID_T, ByRef Count As Byte, Optional ByVal pattern As Byte = 0) As Integer
    Public Declare Function su_ReadTagID_Single_ForManyTag Lib "spapi.dll" Alias "su_ReadTagID_Single_ForManyTag" (ByVal iCommNo As Integer, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagID() As TypeCTagID_T, ByRef Count As Byte, Optional ByVal pattern As Byte = 0) As Integer
    ''' <summary>
    ''' The tag arrives ByRef, so the handler reads it in place. The user value passed to the
    ''' starting call is handed back unchanged so one handler can tell callers apart.
    ''' </summary>
    Public Delegate Function READ_MULTIPLE_CALLBACK(ByRef tagID As TypeCTagID_T, ByVal user As Integer) As Integer
    ''' <summary>
    ''' The delegate is marshaled to a native function pointer. The caller must keep a reference to
    ''' the delegate object for as long as the native side may still invoke it, or the garbage
    ''' collector can free it while the pointer is in use.
    ''' </summary>
    <CLSCompliant(False)>
    Public Declare Function so_ReadTagID_Multiple Lib "spapi.dll" Alias "so_ReadTagID_Multiple" (ByVal iCommNo As Integer, ByVal Cycle As UShort, ByVal Callback As READ_MULTIPLE_CALLBACK, ByVal user As Integer) As Integer
    <CLSCompliant(False)>
    Public Declare Function su_ReadTagID_Multiple Lib "spapi.dll" Alias "su_ReadTagID_Multiple" (ByVal iCommNo As Integer, ByVal Cycle As UShort, ByVal Callback As READ_MULTIPLE_CALLBACK, ByVal user As Integer, Optional ByVal pattern As Byte = 0) As Integer
    <CLSCompliant(False)>
    Public Declare Function su_ReadTagID_Multiple_ForManyTag Lib "spapi.dll" Alias "su_ReadTagID_Multiple_ForManyTag" (ByVal iCommNo As Integer, ByVal Cycle As UShort, ByVal Callback As READ_MULTIPLE_CALLBACK, ByVal user As Integer, Optional ByVal pattern As Byte = 0) As Integer
    Public Declare Function so_StopReadTagID_Multiple Lib "spapi.dll" Alias "so_StopReadTagID_Multiple" (ByVal iCommNo As Integer) As Integer
    ''' <summary>
    ''' The parameter block is passed ByRef, so pass, UII, MB, SA and the TMD.Length request go in,
    ''' and TMD comes back holding the data. Constructor must have been called on it first.
    ''' </summary>
    Public Declare Function so_ReadTagMemory Lib "spapi.dll" Alias "so_ReadTagMemory" (ByVal iCommNo As Integer, ByRef ReadParam As TagReadWrite_T) As Integer
    Public Declare Function so_WriteTagData Lib "spapi.dll" Alias "so_WriteTagData" (ByVal iCommNo As Integer, ByRef WriteParam As TagReadWrite_T) As Integer
    ''' <summary>
    ''' vflag and tflag default to 0 when omitted, and the compiler supplies that 0 at the call
    ''' site.
    ''' </summary>
    Public Declare Function su_WriteTagData Lib "spapi.dll" Alias "su_WriteTagData" (ByVal iCommNo As Integer, ByRef WriteParam As TagReadWrite_T, Optional ByVal vflag As Byte = 0, Optional ByVal tflag As Byte = 0) As Integer
    Public Declare Function so_BlockWriteTagData Lib "spapi.dll" Alias "so_BlockWriteTagData" (ByVal iCommNo As Integer, ByRef WriteParam As TagReadWrite_T, Optional ByVal flag As Byte = 0) As Integer
    ''' <summary>
    ''' kPW is passed as a pinned byte array; its required length is not expressed in the
    ''' declaration, so the caller must size it for the native side.
    ''' </summary>
    Public Declare Function so_KillTag Lib "spapi.dll" Alias "so_KillTag" (ByVal iCommNo As Integer, ByRef tagID As TypeCTagID_T, ByVal kPW() As Byte) As Integer
    Public Declare Function so_LockTag Lib "spapi.dll" Alias "so_LockTag" (ByVal iCommNo As Integer, ByRef tagID As TypeCTagID_T, ByVal aPW() As Byte, ByVal flag() As Byte) As Integer
    Public Declare Function so_ChangeEAS Lib "spapi.dll" Alias "so_ChangeEAS" (ByVal iCommNo As Integer, ByRef tagID As TypeCTagID_T, ByVal aPW() As Byte, ByVal flag As Byte) As Integer
    Public Declare Function so_EASAlarm Lib "spapi.dll" Alias "so_EASAlarm" (ByVal iCommNo As Integer) As Integer
    ''' <summary>
    ''' Works like the tag ID reads: In and Out copy results back into the array. Each
    ''' TypeCTagRssi_T element needs Constructor, which also initialises its nested UII.
    ''' </summary>
    Public Declare Function so_GetTagRssi Lib "spapi.dll" Alias "so_GetTagRssi" (ByVal iCommNo As Integer, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagRssi() As TypeCTagRssi_T, ByRef Count As Byte) As Integer
    Public Declare Function so_GetTagRssi_ForManyTag Lib "spapi.dll" Alias "so_GetTagRssi_ForManyTag" (ByVal iCommNo As Integer, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagRssi() As TypeCTagRssi_T, ByRef Count As Byte) As Integer
    ''' <summary>
    ''' The whole 80-byte block is marshaled in and copied back out, so fields the native side sets
    ''' become visible in the caller's variable after the call.
    ''' </summary>
    Public Declare Function so_BlockPermalock Lib "spapi.dll" Alias "so_BlockPermalock" (ByVal iCommNo As Integer, ByRef BPParam As BlockPermalockParam_T) As Integer
    Public Declare Function so_GetCurrentRFchannel Lib "spapi.dll" Alias "so_GetCurrentRFchannel" (ByVal iCommNo As Integer, ByRef cResult As Byte) As Integer
    Public Declare Function so_SetCurrentRFchannel Lib "spapi.dll" Alias "so_SetCurrentRFchannel" (ByVal iCommNo As Integer, ByVal channel As Byte, ByVal cno As Byte) As Integer
    ''' <summary>
    ''' Three separate Short values come back by reference. Each must be a variable, not an
    ''' expression, for the result to reach the caller.
    ''' </summary>
    Public Declare Function so_GetTxPower Lib "spapi.dll" Alias "so_GetTxPower" (ByVal iCommNo As Integer, ByRef PA As Short, ByRef DA As Short, ByRef Offset As Short) As Integer
    Public Declare Function so_SetTxPAPower Lib "spapi.dll" Alias "so_SetTxPAPower" (ByVal iCommNo As Integer, ByVal PWR As Short) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_GetRSSI Lib "spapi.dll" Alias "so_GetRSSI" (ByVal iCommNo As Integer, ByRef RSSI As UShort) As Integer
    Public Declare Function so_ScanRSSI Lib "spapi.dll" Alias "so_ScanRSSI" (ByVal iCommNo As Integer, ByRef rssiParam As RssiParam_T) As Integer
    Public Declare Function so_SetEEPROM Lib "spapi.dll" Alias "so_SetEEPROM" (ByVal iCommNo As Integer, ByVal store As Byte) As Integer
    Public Declare Function so_SetHoppingSequence Lib "spapi.dll" Alias "so_SetHoppingSequence" (ByVal iCommNo As Integer, ByVal sequence As Byte) As Integer
    Public Declare Function so_GetHoppingSequence Lib "spapi.dll" Alias "so_GetHoppingSequence" (ByVal iCommNo As Integer, ByRef sequence As Byte) As Integer
    Public Declare Function so_SetFrequencyHopping Lib "spapi.dll" Alias "so_SetFrequencyHopping" (ByVal iCommNo As Integer, ByVal flag As Byte) As Integer
    Public Declare Function so_GetFrequencyHopping Lib "spapi.dll" Alias "so_GetFrequencyHopping" (ByVal iCommNo As Integer, ByRef flag As Byte) As Integer
    Public Declare Function so_SpSetIOPortState Lib "spapi.dll" Alias "so_SpSetIOPortState" (ByVal iCommNo As Integer, ByVal category As Byte, ByVal state As Byte) As Integer
    Public Declare Function so_SpGetIOPortState Lib "spapi.dll" Alias "so_SpGetIOPortState" (ByVal iCommNo As Integer, ByVal category As Byte, ByRef state As Byte) As Integer
    Public Declare Function so_SpSetIOPortValue Lib "spapi.dll" Alias "so_SpSetIOPortValue" (ByVal iCommNo As Integer, ByVal port As Byte, ByVal value As Byte) As Integer
    Public Declare Function so_SpGetIOPortValue Lib "spapi.dll" Alias "so_SpGetIOPortValue" (ByVal iCommNo As Integer, ByVal port As Byte, ByRef value As Byte) As Integer
    Public Declare Function so_SetCommandRetry Lib "spapi.dll" Alias "so_SetCommandRetry" (ByVal iCommNo As Integer, ByVal SelectRetry As Byte, ByVal ReadRetry As Byte, ByVal WriteRetry As Byte) As Integer
    Public Declare Function so_GetCommandRetry Lib "spapi.dll" Alias "so_GetCommandRetry" (ByVal iCommNo As Integer, ByRef SelectRetry As Byte, ByRef ReadRetry As Byte, ByRef WriteRetry As Byte) As Integer
    Public Declare Function so_SetSelectBankSetting Lib "spapi.dll" Alias "so_SetSelectBankSetting" (ByVal iCommNo As Integer, ByVal bank As Byte, ByVal TIDLength As Byte) As Integer
    Public Declare Function so_GetSelectBankSetting Lib "spapi.dll" Alias "so_GetSelectBankSetting" (ByVal iCommNo As Integer, ByRef bank As Byte, ByRef TIDLength As Byte) As Integer
    ''' <summary>
    ''' The same byte-array pattern serves both directions: set reads from readerID, and get writes
    ''' into it. Neither declaration carries a length, so the caller must know the buffer size.
    ''' </summary>
    Public Declare Function so_SetReaderID Lib "spapi.dll" Alias "so_SetReaderID" (ByVal iCommNo As Integer, ByVal readerID() As Byte) As Integer
    Public Declare Function so_GetReaderID Lib "spapi.dll" Alias "so_GetReaderID" (ByVal iCommNo As Integer, ByVal readerID() As Byte) As Integer
    Public Declare Function so_ResetReader Lib "spapi.dll" Alias "so_ResetReader" (ByVal iCommNo As Integer) As Integer
    Public Declare Function so_ResetReaderAnyTime Lib "spapi.dll" Alias "so_ResetReaderAnyTime" (ByVal iCommNo As Integer) As Integer
    Public Declare Function so_SpSetLineSpeed Lib "spapi.dll" Alias "so_SpSetLineSpeed" (ByVal iCommNo As Integer, ByVal speed As Byte) As Integer
    Public Declare Function so_SpGetLineSpeed Lib "spapi.dll" Alias "so_SpGetLineSpeed" (ByVal iCommNo As Integer, ByRef speed As Byte) As Integer
    Public Declare Function so_WriteTagData_CustomVerify Lib "spapi.dll" Alias "so_WriteTagData_CustomVerify" (ByVal iCommNo As Integer, ByRef WriteParam As TagReadWrite_T) As Integer
    ''' <summary>
    ''' Send and Recv are each copied as 1029-byte blocks, Send into native memory and Recv back
    ''' out, so both need Constructor before the call.
    ''' </summary>
    Public Declare Function so_SpTransmit Lib "spapi.dll" Alias "so_SpTransmit" (ByVal iCommNo As Integer, ByRef Send As SpMessage_T, ByRef Recv As SpMessage_T) As Integer
    Public Declare Function so_SetProtocol Lib "spapi.dll" Alias "so_SetProtocol" (ByVal iCommNo As Integer, ByVal protocol As Byte) As Integer
    Public Declare Function so_GetProtocol Lib "spapi.dll" Alias "so_GetProtocol" (ByVal iCommNo As Integer, ByRef protocol As Byte) As Integer
    Public Declare Function so_SoSetLineSpeed Lib "spapi.dll" Alias "so_SoSetLineSpeed" (ByVal iCommNo As Integer, ByVal flag As Byte, ByVal speed As Byte) As Integer
    Public Declare Function so_SoGetLineSpeed Lib "spapi.dll" Alias "so_SoGetLineSpeed" (ByVal iCommNo As Integer, ByVal flag As Byte, ByRef speed As Byte) As Integer
    Public Declare Function so_GetReaderType Lib "spapi.dll" Alias "so_GetReaderType" (ByVal iCommNo As Integer, ByRef category As Byte) As Integer
    Public Declare Function so_ReadEEPROM Lib "spapi.dll" Alias "so_ReadEEPROM" (ByVal iCommNo As Integer, ByRef ReadParam As EEPROMReadWrite_T) As Integer
    Public Declare Function so_WriteEEPROM Lib "spapi.dll" Alias "so_WriteEEPROM" (ByVal iCommNo As Integer, ByRef WriteParam As EEPROMReadWrite_T) As Integer
    Public Declare Function so_ReleasePairing Lib "spapi.dll" Alias "so_ReleasePairing" (ByVal iCommNo As Integer) As Integer
    Public Declare Function so_SoControlIOPort Lib "spapi.dll" Alias "so_SoControlIOPort" (ByVal iCommNo As Integer, ByVal port As Byte, ByVal pattern As Byte, ByVal time As Byte) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_SoSetIOPortDirection Lib "spapi.dll" Alias "so_SoSetIOPortDirection" (ByVal iCommNo As Integer, ByVal flag As UShort) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_SoGetIOPortDirection Lib "spapi.dll" Alias "so_SoGetIOPortDirection" (ByVal iCommNo As Integer, ByRef flag As UShort) As Integer
    Public Declare Function so_SoOutputIOPort Lib "spapi.dll" Alias "so_SoOutputIOPort" (ByVal iCommNo As Integer, ByVal port As Byte, ByVal flag As Byte) As Integer
    Public Declare Function so_SoInputIOPort Lib "spapi.dll" Alias "so_SoInputIOPort" (ByVal iCommNo As Integer, ByVal port As Byte, ByRef state As Byte) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_SetDefaultOutputIOPortValue Lib "spapi.dll" Alias "so_SetDefaultOutputIOPortValue" (ByVal iCommNo As Integer, ByVal flag As UShort) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_GetDefaultOutputIOPortValue Lib "spapi.dll" Alias "so_GetDefaultOutputIOPortValue" (ByVal iCommNo As Integer, ByRef flag As UShort) As Integer
    Public Declare Function so_SetStorageLocation Lib "spapi.dll" Alias "so_SetStorageLocation" (ByVal iCommNo As Integer, ByVal flag As Byte) As Integer
    Public Declare Function so_GetStorageLocation Lib "spapi.dll" Alias "so_GetStorageLocation" (ByVal iCommNo As Integer, ByRef flag As Byte) As Integer
    Public Declare Function so_SetPowerOnParameter Lib "spapi.dll" Alias "so_SetPowerOnParameter" (ByVal iCommNo As Integer, ByVal param As Byte) As Integer
    Public Declare Function so_GetPowerOnParameter Lib "spapi.dll" Alias "so_GetPowerOnParameter" (ByVal iCommNo As Integer, ByRef param As Byte) As Integer
    ''' <summary>
    ''' Results fill the caller's tagIDs array, and Count comes back ByRef. flag and value are
    ''' passed through to the native side as given.
    ''' </summary>
    <CLSCompliant(False)>
    Public Declare Function so_ReadTagID_Multiple_Stock Lib "spapi.dll" Alias "so_ReadTagID_Multiple_Stock" (ByVal iCommNo As Integer, ByVal flag As Byte, ByVal value As UShort, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagIDs() As TypeCTagID_T, ByRef Count As Byte) As Integer
    <CLSCompliant(False)>
    Public Declare Function su_ReadTagID_Multiple_Stock Lib "spapi.dll" Alias "su_ReadTagID_Multiple_Stock" (ByVal iCommNo As Integer, ByVal flag As Byte, ByVal value As UShort, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagIDs() As TypeCTagID_T, ByRef Count As Byte, Optional ByVal pattern As Byte = 0) As Integer
    <CLSCompliant(False)>
    Public Declare Function su_ReadTagID_Multiple_Stock_ForManyTag Lib "spapi.dll" Alias "su_ReadTagID_Multiple_Stock_ForManyTag" (ByVal iCommNo As Integer, ByVal flag As Byte, ByVal value As UShort, <System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out> ByVal tagIDs() As TypeCTagID_T, ByRef Count As Byte, Optional ByVal pattern As Byte = 0) As Integer
    ''' <summary>
    ''' SizeParamIndex:=1 tells the marshaler to build the tagIDs array using the second parameter,
    ''' Count, as its length. For example, Count = 3 yields a three-element array of 70-byte
    ''' notices.
    ''' </summary>
    Public Delegate Sub TAGINFO_NOTICE_CALLBACK(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeParamIndex:=1)> ByVal tagIDs() As TypeCTagNotice_T, ByVal Count As Byte, ByVal user As Integer)
    ''' <summary>
    ''' The same lifetime rule as the read callbacks applies. The TAGINFO_NOTICE_CALLBACK delegate
    ''' must stay referenced for as long as the native side may raise notices.
    ''' </summary>
    Public Declare Function so_StartOperatingMode Lib "spapi.dll" Alias "so_StartOperatingMode" (ByVal iCommNo As Integer, ByVal Callback As TAGINFO_NOTICE_CALLBACK, ByVal user As Integer) As Integer
    Public Declare Function so_StopOperatingMode Lib "spapi.dll" Alias "so_StopOperatingMode" (ByVal iCommNo As Integer) As Integer
    Public Declare Function so_GetOperatingModeState Lib "spapi.dll" Alias "so_GetOperatingModeState" (ByVal iCommNo As Integer, ByRef flag As Byte) As Integer
    ''' <summary>
    ''' mode defaults to 0 when omitted, and antenna is an unsigned 16-bit value, hence the
    ''' compliance attribute.
    ''' </summary>
    <CLSCompliant(False)>
    Public Declare Function so_SetOperatingParameter Lib "spapi.dll" Alias "so_SetOperatingParameter" (ByVal iCommNo As Integer, ByVal antenna As UShort, ByVal wait As Byte, Optional ByVal mode As Byte = 0) As Integer
    ''' <summary>
    ''' For an Optional ByRef argument that is omitted, VB passes a hidden temporary holding 0
    ''' (Nothing for Byte). The native side can write to it, but the caller never sees that value.
    ''' </summary>
    <CLSCompliant(False)>
    Public Declare Function so_GetOperatingParameter Lib "spapi.dll" Alias "so_GetOperatingParameter" (ByVal iCommNo As Integer, ByRef antenna As UShort, ByRef wait As Byte, Optional ByRef mode As Byte = Nothing) As Integer
    ''' <summary>
    ''' readerName is the pinned source buffer, and Length tells the native side how many of its
    ''' bytes to use, up to 255.
    ''' </summary>
    Public Declare Function so_SetReaderName Lib "spapi.dll" Alias "so_SetReaderName" (ByVal iCommNo As Integer, ByVal readerName() As Byte, ByVal Length As Byte) As Integer
    Public Declare Function so_GetReaderName Lib "spapi.dll" Alias "so_GetReaderName" (ByVal iCommNo As Integer, ByVal readerName() As Byte, ByRef Length As Byte) As Integer
    ''' <summary>
    ''' Mirrors so_SpTransmit but with 1040-byte SoMessage_T blocks, so both arguments must have
    ''' been initialised with Constructor.
    ''' </summary>
    Public Declare Function so_SoTransmit Lib "spapi.dll" Alias "so_SoTransmit" (ByVal iCommNo As Integer, ByRef Send As SoMessage_T, ByRef Recv As SoMessage_T) As Integer
    Public Declare Function so_SetQuery Lib "spapi.dll" Alias "so_SetQuery" (ByVal iCommNo As Integer, ByVal mode As Byte, ByVal query As Byte) As Integer
    Public Declare Function so_GetQuery Lib "spapi.dll" Alias "so_GetQuery" (ByVal iCommNo As Integer, ByRef mode As Byte, ByRef query As Byte) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_SetDwellTime Lib "spapi.dll" Alias "so_SetDwellTime" (ByVal iCommNo As Integer, ByVal time As UShort) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_GetDwellTime Lib "spapi.dll" Alias "so_GetDwellTime" (ByVal iCommNo As Integer, ByRef time As UShort) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_SetRoundCount Lib "spapi.dll" Alias "so_SetRoundCount" (ByVal iCommNo As Integer, ByVal count As UShort) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_GetRoundCount Lib "spapi.dll" Alias "so_GetRoundCount" (ByVal iCommNo As Integer, ByRef count As UShort) As Integer
    Public Declare Function so_SetAntennaPort Lib "spapi.dll" Alias "so_SetAntennaPort" (ByVal iCommNo As Integer, ByVal port As Byte) As Integer
    Public Declare Function so_GetAntennaPort Lib "spapi.dll" Alias "so_GetAntennaPort" (ByVal iCommNo As Integer, ByRef port As Byte) As Integer
    ''' <summary>
    ''' Differs from READ_MULTIPLE_CALLBACK only in carrying two user values, both passed back
    ''' unchanged to the handler.
    ''' </summary>
    Public Delegate Function READ_MULTIPLE_NOMERGE_CALLBACK(ByRef tagID As TypeCTagID_T, ByVal user1 As Integer, ByVal user2 As Integer) As Integer
    ''' <summary>
    ''' Omitted user2 and pattern are sent as 0, since Nothing converts to 0 for Integer and Byte.
    ''' </summary>
    <CLSCompliant(False)>
    Public Declare Function so_ReadTagID_Multiple_Nomerge Lib "spapi.dll" Alias "so_ReadTagID_Multiple_Nomerge" (ByVal iCommNo As Integer, ByVal Cycle As UShort, ByVal Callback As READ_MULTIPLE_NOMERGE_CALLBACK, ByVal user1 As Integer, Optional ByVal user2 As Integer = Nothing, Optional ByVal pattern As Byte = Nothing) As Integer
    ''' <summary>
    ''' Declares from here on omit both ByVal and ByRef on some parameters, and VB.NET treats those
    ''' as ByVal. They also omit Alias, so the entry point name is the function name itself.
    ''' </summary>
    Public Declare Function so_GetTxPowerAnt Lib "spapi.dll" (iCommNo As Integer, antennaNum As Byte, ByRef PA As Short, ByRef DA As Short, ByRef Offset As Short) As Integer
    Public Declare Function so_SetTxPAPowerAnt Lib "spapi.dll" (iCommNo As Integer, antennaNum As Byte, PWR As Short) As Integer
    Public Declare Function so_SetSessionAnt Lib "spapi.dll" (iCommNo As Integer, antennaNum As Byte, session As Byte) As Integer
    Public Declare Function so_GetSessionAnt Lib "spapi.dll" (iCommNo As Integer, antennaNum As Byte, ByRef session As Byte) As Integer
    ''' <summary>
    ''' value1 and value2 default to Nothing, which for Short is 0, so a call with only condition
    ''' sends zeros for both.
    ''' </summary>
    Public Declare Function so_SetRssiFilter Lib "spapi.dll" (iCommNo As Integer, condition As Byte, Optional value1 As Short = Nothing, Optional value2 As Short = Nothing) As Integer
    Public Declare Function so_GetRssiFilter Lib "spapi.dll" (iCommNo As Integer, ByRef condition As Byte, ByRef value1 As Short, ByRef value2 As Short) As Integer
    Public Declare Function so_SetSessionState Lib "spapi.dll" (iCommNo As Integer, flag As Byte) As Integer
    Public Declare Function so_GetSessionState Lib "spapi.dll" (iCommNo As Integer, ByRef flag As Byte) As Integer
    '
    ' Keypad_Mode Functions
    '
    Public Declare Function so_StartKeypadMode Lib "spapi.dll" (iCommNo As Integer, mode As Byte, KeypadCallback As KEYPAD_NOTICE_CALLBACK, FuncCallback As FUNCTION_NOTICE_CALLBACK, user As Integer) As Integer
    Public Declare Function so_StopKeypadMode Lib "spapi.dll" (iCommNo As Integer) As Integer
    ''' <summary>
    ''' mode comes back by reference. The keypad functions that follow use the same iCommNo as every
    ''' other call.
    ''' </summary>
    Public Declare Function so_GetKeypadModeState Lib "spapi.dll" (iCommNo As Integer, ByRef mode As Byte) As Integer
    ''' <summary>
    ''' data is a pinned buffer filled by the native side, and dataLen comes back ByRef as a Byte,
    ''' so it can report at most 255.
    ''' </summary>
    Public Declare Function so_GetKeypadData Lib "spapi.dll" (iCommNo As Integer, data() As Byte, ByRef dataLen As Byte) As Integer
    Public Declare Function so_OutputLCD Lib "spapi.dll" (iCommNo As Integer, data() As Byte, dataLen As Byte) As Integer
    '
    ' Keypad_Mode Callback Functions
    '
    Public Delegate Sub KEYPAD_NOTICE_CALLBACK(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPArray, SizeParamIndex:=1)> ByVal keyData() As Byte, ByVal Length As Byte, ByVal user As Integer)
    ''' <summary>
    ''' Delegates passed to so_StartKeypadMode are native function pointers, so both must stay
    ''' referenced for as long as the native side may call them.
    ''' </summary>
    Public Delegate Sub FUNCTION_NOTICE_CALLBACK(ByVal func As Byte, ByVal user As Integer)

    Public Declare Function so_SetAntennaSwitchNum Lib "spapi.dll" (iCommNo As Integer, antennaNum As Byte) As Integer
    Public Declare Function so_GetAntennaSwitchNum Lib "spapi.dll" (iCommNo As Integer, ByRef antennaNum As Byte) As Integer
    Public Declare Function so_SetAntennaSwitchState Lib "spapi.dll" (iCommNo As Integer, antenna1 As Byte, antenna2 As Byte) As Integer
    Public Declare Function so_GetAntennaSwitchState Lib "spapi.dll" (iCommNo As Integer, ByRef antenna1 As Byte, ByRef antenna2 As Byte) As Integer
    ''' <summary>
    ''' The 51-byte structure goes in and comes back ByRef for both set and get, so PIN and BTName
    ''' must be allocated through Constructor first.
    ''' </summary>
    Public Declare Function so_SetBTSettings Lib "spapi.dll" (iCommNo As Integer, ByRef BTSettings As BTSettings_T) As Integer
    Public Declare Function so_GetBTSettings Lib "spapi.dll" (iCommNo As Integer, ByRef BTSettings As BTSettings_T) As Integer
    Public Declare Function so_SetDestinationAddress Lib "spapi.dll" (iCommNo As Integer, destAddr As Byte) As Integer
    Public Declare Function so_GetDestinationAddress Lib "spapi.dll" (iCommNo As Integer, ByRef destAddr As Byte) As Integer
    Public Declare Function so_SetSourceAddress Lib "spapi.dll" (iCommNo As Integer, srcAddr As Byte) As Integer
    Public Declare Function so_GetSourceAddress Lib "spapi.dll" (iCommNo As Integer, ByRef srcAddr As Byte) As Integer
    Public Declare Function so_SetSelectSP Lib "spapi.dll" (iCommNo As Integer, number As Byte) As Integer
    Public Declare Function so_GetSelectSP Lib "spapi.dll" (iCommNo As Integer, ByRef number As Byte) As Integer
    Public Declare Function so_GetControlMultipleSP Lib "spapi.dll" (iCommNo As Integer, ByRef flag As Byte) As Integer
    Public Declare Function so_SetAntennaCtrlMethod Lib "spapi.dll" (iCommNo As Integer, flag As Byte) As Integer
    Public Declare Function so_GetAntennaCtrlMethod Lib "spapi.dll" (iCommNo As Integer, ByRef flag As Byte) As Integer
    Public Declare Function so_SetVibBuzz Lib "spapi.dll" (iCommNo As Integer, vibratorOn As Byte, buzzerOn As Byte) As Integer
    Public Declare Function so_GetVibBuzz Lib "spapi.dll" (iCommNo As Integer, ByRef vibratorOn As Byte, ByRef buzzerOn As Byte) As Integer
    Public Declare Function so_SetUBarMode Lib "spapi.dll" (iCommNo As Integer, mode As Byte) As Integer
    Public Declare Function so_GetUBarMode Lib "spapi.dll" (iCommNo As Integer, ByRef mode As Byte) As Integer
    ''' <summary>
    ''' codeLength is an unsigned 16-bit count returned by reference, while code is a
    ''' caller-allocated buffer the native side writes into.
    ''' </summary>
    <CLSCompliant(False)>
    Public Declare Function so_StartBarcodeRead Lib "spapi.dll" (iCommNo As Integer, readTime As Byte, code() As Byte, ByRef codeLength As UShort) As Integer
    ''' <summary>
    ''' recvMsgLen is an Integer returned ByRef, and timeout is unsigned, which is why the
    ''' declaration is marked non-CLS-compliant.
    ''' </summary>
    <CLSCompliant(False)>
    Public Declare Function so_RecvMessage Lib "spapi.dll" (iCommNo As Integer, recvMsg() As Byte, ByRef recvMsgLen As Integer, timeout As UInteger) As Integer
    <CLSCompliant(False)>
    Public Declare Function so_SetReceiveTimeout Lib "spapi.dll" (iCommNo As Integer, timeout As UInteger) As Integer
    ''' <summary>
    ''' The monitor delegate carries a String argument converted by the marshaler on each call. Like
    ''' every callback here, it must stay referenced while registered.
    ''' </summary>
    Public Delegate Sub COMMAND_MONITOR_CALLBACK(ByVal msg As String, ByVal user As Integer)
    Public Declare Function so_SetCommandMonitor Lib "spapi.dll" (iCommNo As Integer, Callback As COMMAND_MONITOR_CALLBACK, user As Integer) As Integer
    ''' <summary>
    ''' The tag structure is passed ByRef, so its arrays must have been allocated through
    ''' Constructor before use.
    ''' </summary>
    Public Declare Function so_SetDummyTag Lib "spapi.dll" (iCommNo As Integer, ByRef dummyTag As TypeCTagID_T) As Integer
#Region " Command Response Code "

    ''' <summary>
    ''' Results are compared against these values, and OK (0) is the only success code defined here.
    ''' The remaining codes fall into two groups: negative values for connection and timing
    ''' failures, and positive values of one byte or less.
    ''' </summary>
    Public Const OK As Integer = &H0                                   ' Normal completion
    ''' <summary>
    ''' Without a type suffix, &amp;HFFFFFFFF is read as an Integer with the sign bit set, so its
    ''' value is -1.
    ''' </summary>
    Public Const ERR_NG As Integer = &HFFFFFFFF                        ' Check original error message code. Original error message code is lower 1 byte.
    ''' <summary>
    ''' By the same two's-complement reading, &amp;HFFFFFFFE is -2, &amp;HFFFFFFFD is -3 and
    ''' &amp;HFFFFFFFC is -4.
    ''' </summary>
    Public Const ERR_ENTRY_MAX As Integer = &HFFFFFFFE                 ' Number of COM files that can be opened beyond the maximum number.
    Public Const ERR_COM_OPEN As Integer = &HFFFFFFFD                  ' COM file open failed
    Public Const ERR_COM_CLOSE As Integer = &HFFFFFFFC                 ' COM file close failure
    ''' <summary>
    ''' &amp;HFFFFFFF9 is -7; no constant is defined for -5 or -6.
    ''' </summary>
    Public Const ERR_TIME_OUT As Integer = &HFFFFFFF9                  ' Time out
    ''' <summary>
    ''' From here on the codes are positive; for example, &amp;H9 is 9, &amp;H10 is 16 and &amp;HB
    ''' is 11, so no two codes collide.
    ''' </summary>
    Public Const ERR_READ_MEMORY As Integer = &H9                      ' Data reading failure
    Public Const ERR_WRITE_DATA As Integer = &H10                      ' Data writing failure
    Public Const ERR_MULTIPLE_OPERATION As Integer = &HB               ' Multi-TAG collective access failure
    Public Const ERR_NOT_IN_MODE_MULTIPLE As Integer = &HD             ' The command is not executed in collective access mode.
    Public Const ERR_INVALID_PARAMETER As Integer = &HE                ' Invalid coulisse value {Error caused by access to the area (LOCK process, etc.) different from intention}
    Public Const ERR_KILL_TAG As Integer = &H12                        ' Failure to withdraw (kill) TAG
    Public Const ERR_LOCK_TAG As Integer = &H13                        ' Failure of TAG locking
    Public Const ERR_READ_TAG As Integer = &H15                        ' Failure of TAG reading
    Public Const ERR_ACCESS_TAG As Integer = &H16                      ' Failure to access TAG
    Public Const ERR_NOT_SUPPORTED_COMMAND As Integer = &H17           ' Unsupported command
    ''' <summary>
    ''' &amp;H20 is 32, distinct from ERR_WRITE_DATA at &amp;H10 (16), even though both are written
    ''' as two hex digits.
    ''' </summary>
    Public Const ERR_NOT_RESPONSE As Integer = &H20                      ' Serial port response nothing (address conflict / command format error / preamble or terminator error)
    Public Const ERR_CHECK_CODE As Integer = &HE0                      ' Command generation error
    Public Const ERR_PARAMETER As Integer = &HFD                       ' Parameter error
    Public Const ERR_BCC As Integer = &HFE                             ' BCC error
    ''' <summary>
    ''' &amp;HFF is 255, the largest of the positive codes.
    ''' </summary>
    Public Const ERR_UNKNOWN As Integer = &HFF                         ' Undefined error

#End Region
#Region " Command Format Constants "

    ' SP Header
    Public Const PREAMBLE As Byte = &HBB                             ' Setup Parameter Header
    ' SP End-Mark
    Public Const END_MARK As Byte = &H7E                             ' Setup Parameter Trailer
    'eConsole Protocol
    Public Const SYMBOL As Byte = &H53                               ' SO Symbol


#End Region

End Class
End Namespace
