' Declares the constants, one parameter structure and the native entry points that let Visual
' Basic code drive an ART2933 acquisition board through the ART2933 library, along with file,
' event and delay helpers from the PCI8932 library. The IntPtr handle returned by
' ART2933_CreateDevice is the first argument of the device calls for AD, DA, digital I/O,
' counters, ports and version. The AD setup calls share one ART2933_PARA_AD that is passed by
' reference. The module keeps no state of its own, so all device state lives behind the handles.
Option Strict Off
Option Explicit On
Module ART2933
''' <summary>
''' Passed ByRef, so the native code reads or fills these 32-bit fields in place in the caller's
''' variable.
''' </summary>
Public Structure ART2933_PARA_AD
	Dim FirstChannel As Integer
	Dim LastChannel As Integer
	''' <summary>
	''' Takes one of the ART2933_GAINS_* codes.
	''' </summary>
	Dim Gains As Integer
End Structure
'Common
Public Const ART2933_typeText As Integer = &H4000
'Gains
Public Const ART2933_GAINS_1MULT As Integer = &H0
''' <summary>
''' Gain codes run from 0 to 3, and the names pair code n with 2^n times, so &amp;H3 pairs with 8
''' times.
''' </summary>
Public Const ART2933_GAINS_2MULT As Integer = &H1
Public Const ART2933_GAINS_4MULT As Integer = &H2
Public Const ART2933_GAINS_8MULT As Integer = &H3
'Output Range
Public Const ART2933_OUTPUT_0_P5000mV As Integer = &H0
''' <summary>
''' Output range codes go in the OutputRange argument of ART2933_WriteDeviceDA.
''' </summary>
Public Const ART2933_OUTPUT_0_P10000mV As Integer = &H1
Public Const ART2933_OUTPUT_0_P10800mV As Integer = &H2
Public Const ART2933_OUTPUT_N5000_P5000mV As Integer = &H3
Public Const ART2933_OUTPUT_N10000_P10000mV As Integer = &H4
Public Const ART2933_OUTPUT_N10800_P10800mV As Integer = &H5
' mode Open Device
Public Const ART2933_modeRead As Integer = &H0
Public Const ART2933_modeWrite As Integer = &H1
Public Const ART2933_modeReadWrite As Integer = &H2
''' <summary>
''' This value sits apart from the low codes 0 to 2, so it can be combined with Or for the Mode of
''' PCI8932_CreateFileObject: &amp;H1000 Or &amp;H1 gives &amp;H1001.
''' </summary>
Public Const ART2933_modeCreate As Integer = &H1000
'Input Range
Public Const ART2933_INPUT_N10000_P10000mV As Integer = &H0
''' <summary>
''' Input codes count from 0 in a different order from the output codes, so a value from one set
''' cannot stand in for the other.
''' </summary>
Public Const ART2933_INPUT_N5000_P5000mV As Integer = &H1
Public Const ART2933_INPUT_N2500_P2500mV As Integer = &H2
Public Const ART2933_INPUT_0_P10000mV As Integer = &H3
Public Const ART2933_INPUT_0_P5000mV As Integer = &H4
'Device Relative APIs
Public Declare Function ART2933_CreateDevice Lib "ART2933" (ByVal wBaseAddress As UShort) As IntPtr
Public Declare Function ART2933_GetDeviceCurrentBaseAddr Lib "ART2933" (ByVal hDevice As IntPtr) As UShort
Public Declare Function ART2933_ReleaseDevice Lib "ART2933" (ByVal hDevice As IntPtr) As Integer
'AD Conversion APIs
Public Declare Function ART2933_InitDeviceAD Lib "ART2933" (ByVal hDevice As IntPtr, ByRef pADPara As ART2933_PARA_AD) As Integer
''' <summary>
''' ADBuffer passes the address of a single UShort. The read size and the returned size are both
''' counted in 16-bit words, not bytes.
''' </summary>
Public Declare Function ART2933_ReadDeviceAD Lib "ART2933" (ByVal hDevice As IntPtr, ByRef ADBuffer As UShort, ByVal nReadSizeWords As Integer, ByRef nRetSizeWords As Integer) As Integer
Public Declare Function ART2933_ReleaseDeviceAD Lib "ART2933" (ByVal hDevice As IntPtr) As Integer
'AD Para
Public Declare Function ART2933_SaveParaAD Lib "ART2933" (ByVal hDevice As IntPtr, ByRef pADPara As ART2933_PARA_AD) As Integer
Public Declare Function ART2933_LoadParaAD Lib "ART2933" (ByVal hDevice As IntPtr, ByRef pADPara As ART2933_PARA_AD) As Integer
Public Declare Function ART2933_ResetParaAD Lib "ART2933" (ByVal hDevice As IntPtr, ByRef pADPara As ART2933_PARA_AD) As Integer
''' <summary>
''' The load call writes the address back through pBaseAddr, while the save call takes it by value.
''' </summary>
Public Declare Function ART2933_LoadBaseAddr Lib "ART2933" (ByVal hTDevice As IntPtr, ByRef pBaseAddr As UShort) As Integer
Public Declare Function ART2933_SaveBaseAddr Lib "ART2933" (ByVal hTDevice As IntPtr, ByVal wBaseAddr As UShort) As Integer
'DA Conversion APIs
Public Declare Function ART2933_WriteDeviceDA Lib "ART2933" (ByVal hDevice As IntPtr, ByVal OutputRange As Integer, ByVal nDAData As Short, ByVal nDAChannel As Integer) As Integer
'DIo APIs
Public Declare Function ART2933_SetDeviceDO Lib "ART2933" (ByVal hDevice As IntPtr, ByRef bDOSts As Byte) As Integer
Public Declare Function ART2933_GetDeviceDI Lib "ART2933" (ByVal hDevice As IntPtr, ByRef bDISts As Byte) As Integer
Public Declare Function ART2933_RetDeviceDO Lib "ART2933" (ByVal hDevice As IntPtr, ByRef bDOSts As Byte) As Integer
'Counter Operation APIs
Public Declare Function ART2933_SetDeviceCNT Lib "ART2933" (ByVal hDevice As IntPtr, ByVal ContrlMode As UShort, ByVal CNTVal As UShort, ByVal ulChannel As UShort) As Integer
Public Declare Function ART2933_GetDeviceCNT Lib "ART2933" (ByVal hDevice As IntPtr, ByRef pCNTVal As UShort, ByVal ulChannel As UShort) As Integer
'Port Operation APIs
Public Declare Function ART2933_WritePortByte Lib "ART2933" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal Value As Byte) As Integer
Public Declare Function ART2933_WritePortWord Lib "ART2933" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal Value As UShort) As Integer
Public Declare Function ART2933_WritePortULong Lib "ART2933" (ByVal hDevice As IntPtr, ByVal nPort As UInteger, ByVal Value As UInteger) As Integer
Public Declare Function ART2933_ReadPortByte Lib "ART2933" (ByVal hDevice As IntPtr, ByVal nPort As UInteger) As Byte
Public Declare Function ART2933_ReadPortWord Lib "ART2933" (ByVal hDevice As IntPtr, ByVal nPort As UInteger) As UShort
Public Declare Function ART2933_ReadPortULong Lib "ART2933" (ByVal hDevice As IntPtr, ByVal nPort As UInteger) As UInteger
'Version API
Public Declare Function ART2933_GetDevVersion Lib "ART2933" (ByVal hDevice As IntPtr, ByRef pulFmwVersion As UInteger, ByRef pulDriverVersion As UInteger) As Integer
''' <summary>
''' Declare marshals strings as ANSI by default. The file name is passed ByRef, so the native side
''' gets a reference to the string.
''' </summary>
Public Declare Function PCI8932_CreateFileObject Lib "PCI8932" (ByVal hDevice As IntPtr, ByRef strFileName As String, ByVal Mode As Integer) As IntPtr
''' <summary>
''' Sizes and offsets are in bytes while the buffer is Short, so 1024 samples take 2048 bytes.
''' </summary>
Public Declare Function PCI8932_WriteFile Lib "PCI8932" (ByVal hFileObject As IntPtr, ByRef pDataBuffer As Short, ByVal nWriteSizeBytes As Integer) As Integer
Public Declare Function PCI8932_ReadFile Lib "PCI8932" (ByVal hFileObject As IntPtr, ByRef pDataBuffer As Short, ByVal nOffsetBytes As Integer, ByVal nReadSizeBytes As Integer) As Integer
Public Declare Function PCI8932_SetFileOffset Lib "PCI8932" (ByVal hFileObject As IntPtr, ByVal nOffsetBytes As Integer) As Integer
Public Declare Function PCI8932_GetFileLength Lib "PCI8932" (ByVal hFileObject As IntPtr) As UInteger
Public Declare Function PCI8932_ReleaseFile Lib "PCI8932" (ByVal hFileObject As IntPtr) As Integer
Public Declare Function PCI8932_GetDiskFreeBytes Lib "PCI8932" (ByVal strDiskName As String) As UInteger
Public Declare Function PCI8932_CreateSystemEvent Lib "PCI8932" Alias "PCI8932_CreateSystemEvent" () As IntPtr
Public Declare Function PCI8932_ReleaseSystemEvent Lib "PCI8932" (ByVal hEvent As IntPtr) As Integer
Public Declare Function ART2933_CreateVBThread Lib "ART2933" (ByRef hThread As IntPtr, ByVal RoutineAddr As Integer) As Integer
Public Declare Function ART2933_TerminateVBThread Lib "ART2933" (ByVal hThread As IntPtr) As Integer
''' <summary>
''' The delay length is given in microseconds.
''' </summary>
Public Declare Function PCI8932_DelayTimeUs Lib "PCI8932" (ByVal hDevice As IntPtr, ByVal nTimeUs As Integer) As Integer
End Module
