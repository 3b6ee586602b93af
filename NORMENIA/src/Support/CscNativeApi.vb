' Declares constants and platform-invoke entry points for the native CSC32.DLL library, so managed
' code can call it through plain Visual Basic names. The constants come in three numbered groups
' (Status, Result, Mode), and each name carries its own value. Each Declare maps a PascalCase name
' to a camelCase export, passing handles, lengths, timeouts and modes as 32-bit Integers and text
' or buffers as String. The module holds no mutable state, since every member is a Const or a
' Declare. Nothing has to be created first, and the library is loaded when one of these functions
' is first called.
Namespace Support
''' <summary>
''' Module members are implicitly Shared and the module cannot be instantiated, so callers use the
''' members directly, unqualified, once they import the Support namespace.
''' </summary>
Module CscNativeApi
    ''' <summary>
    ''' Public Const values are compiled into the code that uses them, so changing a value here
    ''' needs every consuming assembly to be rebuilt. Each name spells out its number, so a constant
    ''' cannot be renumbered without also being renamed.
    ''' </summary>
    Public Const Status1 As Integer = 1
    Public Const Status2 As Integer = 2
    Public Const Status3 As Integer = 3
    Public Const Status4 As Integer = 4
    Public Const Status5 As Integer = 5
    Public Const Status6 As Integer = 6
    Public Const Status7 As Integer = 7
    Public Const Status8 As Integer = 8
    Public Const Status9 As Integer = 9
    Public Const Status10 As Integer = 10
    Public Const Status11 As Integer = 11
    Public Const Status12 As Integer = 12
    Public Const Status13 As Integer = 13
    Public Const Status14 As Integer = 14
    Public Const Status15 As Integer = 15
    Public Const Status16 As Integer = 16
    Public Const Status17 As Integer = 17
    Public Const Status18 As Integer = 18
    Public Const Status19 As Integer = 19
    Public Const Status20 As Integer = 20
    Public Const Status21 As Integer = 21
    Public Const Status22 As Integer = 22
    Public Const Status23 As Integer = 23
    Public Const Status24 As Integer = 24
    Public Const Status25 As Integer = 25
    Public Const Status26 As Integer = 26
    Public Const Status27 As Integer = 27
    Public Const Status28 As Integer = 28
    Public Const Status29 As Integer = 29
    Public Const Status30 As Integer = 30
    Public Const Status31 As Integer = 31
    Public Const Status32 As Integer = 32
    Public Const Status33 As Integer = 33
    Public Const Status34 As Integer = 34
    Public Const Status35 As Integer = 35
    Public Const Status36 As Integer = 36
    Public Const Status37 As Integer = 37
    Public Const Status38 As Integer = 38
    ''' <summary>
    ''' The Status run is contiguous from 1 to 38 and then jumps to 50, 61 and 62, so values such as
    ''' 39 or 55 have no name in this module.
    ''' </summary>
    Public Const Status50 As Integer = 50
    Public Const Status61 As Integer = 61
    Public Const Status62 As Integer = 62
    ''' <summary>
    ''' Result1 equals Status1 and Result2 equals Status2, so a bare Integer cannot show which group
    ''' it belongs to. The caller has to know which group a value came from before comparing it.
    ''' </summary>
    Public Const Result1 As Integer = 1
    Public Const Result2 As Integer = 2
    ''' <summary>
    ''' The negative Result values run contiguously from -1 to -30, followed only by -74, -75, -104
    ''' and -108.
    ''' </summary>
    Public Const ResultMinus1 As Integer = -1
    Public Const ResultMinus2 As Integer = -2
    Public Const ResultMinus3 As Integer = -3
    Public Const ResultMinus4 As Integer = -4
    Public Const ResultMinus5 As Integer = -5
    Public Const ResultMinus6 As Integer = -6
    Public Const ResultMinus7 As Integer = -7
    Public Const ResultMinus8 As Integer = -8
    Public Const ResultMinus9 As Integer = -9
    Public Const ResultMinus10 As Integer = -10
    Public Const ResultMinus11 As Integer = -11
    Public Const ResultMinus12 As Integer = -12
    Public Const ResultMinus13 As Integer = -13
    Public Const ResultMinus14 As Integer = -14
    Public Const ResultMinus15 As Integer = -15
    Public Const ResultMinus16 As Integer = -16
    Public Const ResultMinus17 As Integer = -17
    Public Const ResultMinus18 As Integer = -18
    Public Const ResultMinus19 As Integer = -19
    Public Const ResultMinus20 As Integer = -20
    Public Const ResultMinus21 As Integer = -21
    Public Const ResultMinus22 As Integer = -22
    Public Const ResultMinus23 As Integer = -23
    Public Const ResultMinus24 As Integer = -24
    Public Const ResultMinus25 As Integer = -25
    Public Const ResultMinus26 As Integer = -26
    Public Const ResultMinus27 As Integer = -27
    Public Const ResultMinus28 As Integer = -28
    Public Const ResultMinus29 As Integer = -29
    Public Const ResultMinus30 As Integer = -30
    Public Const ResultMinus74 As Integer = -74
    Public Const ResultMinus75 As Integer = -75
    Public Const ResultMinus104 As Integer = -104
    Public Const ResultMinus108 As Integer = -108
    ''' <summary>
    ''' Mode0 is zero, the default of an Integer, so an Integer variable that was never assigned
    ''' already compares equal to Mode0.
    ''' </summary>
    Public Const Mode0 As Integer = 0
    Public Const Mode1 As Integer = 1
    Public Const Mode2 As Integer = 2
    ''' <summary>
    ''' A Declare without Ansi, Unicode or Auto uses Ansi marshalling, so each String argument is
    ''' converted to the system ANSI code page. The Alias is required because export lookup is
    ''' case-sensitive, which means cscAcceptConnect and CscAcceptConnect are different entry
    ''' points. A missing DLL raises DllNotFoundException on the first call, and a missing export
    ''' raises EntryPointNotFoundException.
    ''' </summary>
    Public Declare Function CscAcceptConnect Lib "CSC32.DLL" Alias "cscAcceptConnect" (ByVal nSocket As Integer) As Integer
    Public Declare Function CscAttach Lib "CSC32.DLL" Alias "cscAttach" (ByVal sKey As Integer, ByVal sData As Integer, ByVal nLen As Integer) As Integer
    Public Declare Function CscAwaitConnect Lib "CSC32.DLL" Alias "cscAwaitConnect" (ByVal nSocket As Integer, ByVal nMs As Integer) As Integer
    Public Declare Function CscAwaitData Lib "CSC32.DLL" Alias "cscAwaitData" (ByVal nSocket As Integer, ByVal nMs As Integer) As Integer
    ''' <summary>
    ''' CscByteToShort, like CscShortToByte further down, receives only a String and no length, so
    ''' the native side gets just the string itself and its Integer result is the only thing
    ''' returned.
    ''' </summary>
    Public Declare Function CscByteToShort Lib "CSC32.DLL" Alias "cscByteToShort" (ByVal sBuf As String) As Integer
    Public Declare Function CscChallenge Lib "CSC32.DLL" Alias "cscChallenge" (ByVal sStr As String) As Integer
    ''' <summary>
    ''' CscClient and CscClientExt both take host and port in one String plus a time limit.
    ''' CscClientExt adds an sProxies String as its last argument, so switching between the two only
    ''' appends that argument.
    ''' </summary>
    Public Declare Function CscClient Lib "CSC32.DLL" Alias "cscClient" (ByVal sHostPort As String, ByVal nTimeLimit As Integer) As Integer
    Public Declare Function CscClientExt Lib "CSC32.DLL" Alias "cscClientExt" (ByVal sHostPort As String, ByVal nTimeLimit As Integer, ByVal sProxies As String) As Integer
    Public Declare Function CscClose Lib "CSC32.DLL" Alias "cscClose" (ByVal nSocket As Integer) As Integer
    Public Declare Function CscConnectMessage Lib "CSC32.DLL" Alias "cscConnectMessage" (ByVal nHandle As Integer, ByVal nSocket As Integer, ByVal nMessage As Integer) As Integer
    ''' <summary>
    ''' CscCreateUDP takes the port first and the address second, which is the reverse of
    ''' CscServer's address-then-port order. Any new call site should check the order.
    ''' </summary>
    Public Declare Function CscCreateUDP Lib "CSC32.DLL" Alias "cscCreateUDP" (ByVal nPort As Integer, ByVal sAddr As String) As Integer
    ''' <summary>
    ''' Each Crypto function repeats its plain counterpart's parameters and appends sKey and
    ''' nCryptoOffset at the end. For example, CscGetData(nSocket, sBuf, nLen) becomes
    ''' CscCryptoGetData(nSocket, sBuf, nLen, sKey, nCryptoOffset), so moving between the two forms
    ''' means adding or dropping just those two trailing arguments.
    ''' </summary>
    Public Declare Function CscCryptoGetData Lib "CSC32.DLL" Alias "cscCryptoGetData" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    Public Declare Function CscCryptoGetFile Lib "CSC32.DLL" Alias "cscCryptoGetFile" (ByVal nSocket As Integer, ByVal sFileName As String, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    ''' <summary>
    ''' CscCryptoGetFileExt, like CscGetFileExt, takes an Integer nMode where the non-Ext form takes
    ''' a file name. The Put Ext forms, by contrast, keep the file name.
    ''' </summary>
    Public Declare Function CscCryptoGetFileExt Lib "CSC32.DLL" Alias "cscCryptoGetFileExt" (ByVal nSocket As Integer, ByVal nMode As Integer, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    Public Declare Function CscCryptoGetPacket Lib "CSC32.DLL" Alias "cscCryptoGetPacket" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    Public Declare Function CscCryptoPutData Lib "CSC32.DLL" Alias "cscCryptoPutData" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    Public Declare Function CscCryptoPutFile Lib "CSC32.DLL" Alias "cscCryptoPutFile" (ByVal nSocket As Integer, ByVal sFileName As String, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    Public Declare Function CscCryptoPutFileExt Lib "CSC32.DLL" Alias "cscCryptoPutFileExt" (ByVal nSocket As Integer, ByVal sFileName As String, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    Public Declare Function CscCryptoPutPacket Lib "CSC32.DLL" Alias "cscCryptoPutPacket" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer, ByVal sKey As String, ByVal nCryptoOffset As Integer) As Integer
    ''' <summary>
    ''' CscDataCRC takes a starting value nInit ahead of the buffer and its length.
    ''' </summary>
    Public Declare Function CscDataCRC Lib "CSC32.DLL" Alias "cscDataCRC" (ByVal nInit As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscDataMessage Lib "CSC32.DLL" Alias "cscDataMessage" (ByVal nHandle As Integer, ByVal nSocket As Integer, ByVal nMessage As Integer) As Integer
    ''' <summary>
    ''' The buffer String and its length travel as separate arguments, and nothing in these
    ''' declarations ties one to the other. The caller must keep nLen consistent with the String it
    ''' passes, and the same applies to every buffer-and-length pair in this module.
    ''' </summary>
    Public Declare Function CscErrorText Lib "CSC32.DLL" Alias "cscErrorText" (ByVal nError As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscFileCRC Lib "CSC32.DLL" Alias "cscFileCRC" (ByVal sFile As String) As Integer
    Public Declare Function CscFileLength Lib "CSC32.DLL" Alias "cscFileLength" (ByVal sFile As String) As Integer
    ''' <summary>
    ''' CscFillRandom takes an nSeed Integer in addition to the buffer and its length.
    ''' </summary>
    Public Declare Function CscFillRandom Lib "CSC32.DLL" Alias "cscFillRandom" (ByVal sBuf As String, ByVal nLen As Integer, ByVal nSeed As Integer) As Integer
    Public Declare Function CscGetData Lib "CSC32.DLL" Alias "cscGetData" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscGetFile Lib "CSC32.DLL" Alias "cscGetFile" (ByVal nSocket As Integer, ByVal sFile As String) As Integer
    Public Declare Function CscGetFileExt Lib "CSC32.DLL" Alias "cscGetFileExt" (ByVal nSocket As Integer, ByVal nMode As Integer) As Integer
    ''' <summary>
    ''' CscGetInteger and CscSetInteger, like CscGetString and CscSetString, select a value by the
    ''' Integer nVar on a given socket. The Get forms read and the Set forms take the new value as
    ''' their last argument.
    ''' </summary>
    Public Declare Function CscGetInteger Lib "CSC32.DLL" Alias "cscGetInteger" (ByVal nSocket As Integer, ByVal nVar As Integer) As Integer
    Public Declare Function CscGetPacket Lib "CSC32.DLL" Alias "cscGetPacket" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscGetString Lib "CSC32.DLL" Alias "cscGetString" (ByVal nSocket As Integer, ByVal nVar As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscGetUDP Lib "CSC32.DLL" Alias "cscGetUDP" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer, ByVal sAddr As String) As Integer
    Public Declare Function CscIsConnected Lib "CSC32.DLL" Alias "cscIsConnected" (ByVal nSocket As Integer) As Integer
    Public Declare Function CscLaunch Lib "CSC32.DLL" Alias "cscLaunch" (ByVal sBrowser As String, ByVal sUrl As String) As Integer
    ''' <summary>
    ''' CscMakeDotted takes the whole address as one Integer, while CscMakeDotted4 takes four
    ''' separate Integers. Both end with a buffer and its length.
    ''' </summary>
    Public Declare Function CscMakeDotted Lib "CSC32.DLL" Alias "cscMakeDotted" (ByVal nAddress As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscMakeDotted4 Lib "CSC32.DLL" Alias "cscMakeDotted4" (ByVal nAddr1 As Integer, ByVal nAddr2 As Integer, ByVal nAddr3 As Integer, ByVal nAddr4 As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscMulticast Lib "CSC32.DLL" Alias "cscMulticast" (ByVal nSocket As Integer, ByVal nValue As Integer) As Integer
    ''' <summary>
    ''' CscNetToHost16 passes and returns Integer, so its 16-bit value travels in a wider signed
    ''' type.
    ''' </summary>
    Public Declare Function CscNetToHost16 Lib "CSC32.DLL" Alias "cscNetToHost16" (ByVal nNet As Integer) As Integer
    ''' <summary>
    ''' CscNetToHost32 uses UInteger both ways, so a value such as 4294967295 stays positive. If it
    ''' went through a signed Integer it would show up as -1.
    ''' </summary>
    Public Declare Function CscNetToHost32 Lib "CSC32.DLL" Alias "cscNetToHost32" (ByVal nNet As UInteger) As UInteger
    Public Declare Function CscPutData Lib "CSC32.DLL" Alias "cscPutData" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    Public Declare Function CscPutFile Lib "CSC32.DLL" Alias "cscPutFile" (ByVal nSocket As Integer, ByVal sFile As String) As Integer
    Public Declare Function CscPutFileExt Lib "CSC32.DLL" Alias "cscPutFileExt" (ByVal nSocket As Integer, ByVal sFile As String) As Integer
    Public Declare Function CscPutPacket Lib "CSC32.DLL" Alias "cscPutPacket" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer) As Integer
    ''' <summary>
    ''' CscPutUDP takes a port and a timeout after the buffer and its length, whereas CscGetUDP ends
    ''' with an address String.
    ''' </summary>
    Public Declare Function CscPutUDP Lib "CSC32.DLL" Alias "cscPutUDP" (ByVal nSocket As Integer, ByVal sBuf As String, ByVal nLen As Integer, ByVal nPort As Integer, ByVal nTimeout As Integer) As Integer
    Public Declare Function CscReadSize Lib "CSC32.DLL" Alias "cscReadSize" (ByVal nSocket As Integer) As Integer
    ''' <summary>
    ''' CscRelease takes no arguments and returns an Integer.
    ''' </summary>
    Public Declare Function CscRelease Lib "CSC32.DLL" Alias "cscRelease" () As Integer
    Public Declare Function CscResolve Lib "CSC32.DLL" Alias "cscResolve" (ByVal sName As String, ByVal nTimeout As Integer) As Integer
    Public Declare Function CscResponse Lib "CSC32.DLL" Alias "cscResponse" (ByVal sFile As String, ByVal nProtection As Integer, ByVal nMask As Integer, ByVal nMode As Integer, ByVal sBuf As String) As Integer
    ''' <summary>
    ''' CscServer takes the bind address String, then the port, then an nSize Integer.
    ''' </summary>
    Public Declare Function CscServer Lib "CSC32.DLL" Alias "cscServer" (ByVal sBindIp As String, ByVal nPort As Integer, ByVal nSize As Integer) As Integer
    Public Declare Function CscSetInteger Lib "CSC32.DLL" Alias "cscSetInteger" (ByVal nSocket As Integer, ByVal nVar As Integer, ByVal nInt As Integer) As Integer
    Public Declare Function CscSetString Lib "CSC32.DLL" Alias "cscSetString" (ByVal nSocket As Integer, ByVal nVar As Integer, ByVal sStr As String) As Integer
    Public Declare Function CscShortToByte Lib "CSC32.DLL" Alias "cscShortToByte" (ByVal sBuf As String) As Integer
    Public Declare Function CscSleep Lib "CSC32.DLL" Alias "cscSleep" (ByVal nSeconds As Integer) As Integer
    ''' <summary>
    ''' CscSystemTics takes no arguments and returns a plain Integer.
    ''' </summary>
    Public Declare Function CscSystemTics Lib "CSC32.DLL" Alias "cscSystemTics" () As Integer
    ''' <summary>
    ''' CscTestDotted is the last entry point declared here and takes just an address String.
    ''' </summary>
    Public Declare Function CscTestDotted Lib "CSC32.DLL" Alias "cscTestDotted" (ByVal sAddr As String) As Integer
End Module
End Namespace
