' Wraps a native licensing library and picks its 32-bit or 64-bit DLL on each call from the
' process pointer size. The constructor identifies the application to the library and registers a
' 512-byte unmanaged buffer that the library writes error text into. Each instance call then
' stores the native result in LastReturnCode, and ProcessError copies the buffer text into
' LastErrorMessage when that result is not SUCCESS. The constructor must run before any other
' instance call, and Dispose releases licenses before it frees the buffer. The shared checksum
' helpers call the library directly and leave the instance state untouched.
Namespace SYVOLIA.Secure

Friend Class SYVOLIASecure
    Implements IDisposable
    ''' <summary>
    ''' Product-name constants are Shared but not ReadOnly, so any code in the assembly could
    ''' reassign them.
    ''' </summary>
    Public Shared PRODUCT_BUILDER As String = "Builder"
    Public Shared PRODUCT_GEM As String = "GEM"
    Public Shared PRODUCT_IMEX As String = "IMEX"
    Public Shared PRODUCT_RESULTS As String = "Results"
    Public Shared PRODUCT_STARS As String = "STARS"
    Public Shared PRODUCT_WELLWHIZ As String = "WellWhiz"
    Public Shared PRODUCT_WINPROP As String = "WinProp"
    Public Shared PRODUCT_CMOSTSTUDIO As String = "CmostStudio"

    ''' <summary>
    ''' The integer values mirror the native return codes, which every wrapper method converts with
    ''' CType. A native value outside 0 to 15 still converts but matches no named member.
    ''' </summary>
    Public Enum ReturnCode As Integer
        SUCCESS = 0
        BADNAME = 1
        BADVERSION = 2
        BADMULTIPLIER = 3
        BADUPDATEHANDSHAKE = 4
        CMOSTSETBADLY = 5
        NOMATCHINGPRODUCTSINLIST = 6
        PARALLELSETBADLY = 7
        OPTIONSETBADLY = 8
        NOLICENSEDPRODUCTSATALL = 9
        MISSINGFEATURES = 10
        FEATURESLACKKEYS = 11
        CHECKOUTTIMEDOUT = 12
        SYSTEMFAILURE = 13
        TOOMANYWELLS = 14
        UNKNOWNOUTPUTTYPE = 15
    End Enum

    ''' <summary>
    ''' Only OTYPE_BUFFER is used; it makes the library write messages into the buffer given to
    ''' secure_setoutput.
    ''' </summary>
    Private Enum ErrorOutputType As Integer
        OTYPE_DEFAULT = 0
        OTYPE_STANDARD_OUT = 1
        OTYPE_STANDARD_ERROR = 2
        OTYPE_FILEPOINTER = 3
        OTYPE_BUFFER = 4
        OTYPE_MESSAGEBOX = 5
    End Enum

    ''' <summary>
    ''' Each member is a single bit, so members combine with Or: OPTION_CMOST Or
    ''' OPTION_GAPANDRESOLVE gives 1 + 8 = 9. The Options value from GetResources is a UInteger, so
    ''' it needs a cast before a test such as (Options And OPTION_DYNAGRID) &lt;&gt; 0.
    ''' </summary>
    <Flags()>
    Public Enum OptionFlags As Integer
        OPTION_CMOST = 1
        OPTION_DYNAGRID = 2
        OPTION_FORGAS = 4
        OPTION_GAPANDRESOLVE = 8

        'IMEX
        OPTION_IMEX_IAM = 65536

        'STARS
        OPTION_STARS_ARCSANDTRANSPORT = 1048576
        ''' <summary>
        ''' 2097152 is bit 21, just above OPTION_STARS_ARCSANDTRANSPORT at bit 20, so the two never
        ''' overlap.
        ''' </summary>
        OPTION_STARS_THIRDPARTYOPTIONS1 = 2097152
    End Enum

    ''' <summary>
    ''' IntPtr.Size is 8 in a 64-bit process and 4 in a 32-bit one, so this is fixed once per
    ''' process and routes every call to the matching DLL.
    ''' </summary>
    Private Shared ReadOnly Is64Bit As Boolean = IntPtr.Size = 8
    ''' <summary>
    ''' This field is overwritten by every instance call, including the identify call in the
    ''' constructor, so it reflects only the most recent operation.
    ''' </summary>
    Private MyLastReturnCode As ReturnCode = ReturnCode.SUCCESS
    ''' <summary>
    ''' This field holds the unmanaged buffer the native library writes error text into; it is owned
    ''' by this instance and freed in Dispose.
    ''' </summary>
    Private MyErrorStringBuffer As IntPtr = IntPtr.Zero
    Private MyLastErrorMessage As String = String.Empty

    Public Sub New(ApplicationName As String, ApplicationVersion As String)
        If Is64Bit Then
            ' The lengths are the managed strings' character counts; a Nothing name or version
            ' throws here before any buffer is allocated.
            MyLastReturnCode = CType(Secure64Wrapper.secure_identify(ApplicationName, ApplicationVersion, ApplicationName.Length, ApplicationVersion.Length), ReturnCode)
        Else
            MyLastReturnCode = CType(Secure32Wrapper.secure_identify(ApplicationName, ApplicationVersion, ApplicationName.Length, ApplicationVersion.Length), ReturnCode)
        End If
        ' The size is kept as UInteger for the native call and converted to Integer because
        ' AllocHGlobal takes a signed size.
        Dim BufferLength As UInteger = 512
        Dim BufferLengthInt As Integer = CType(BufferLength, Integer)
        MyErrorStringBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLengthInt)
        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(String.Empty)
        Dim OutputType As UInteger = CType(ErrorOutputType.OTYPE_BUFFER, UInteger)
        If Is64Bit Then
            ' The library keeps this pointer, so the buffer must stay allocated for as long as
            ' this instance makes native calls.
            Secure64Wrapper.secure_setoutput(OutputType, MyErrorStringBuffer, BufferLength)
        Else
            Secure32Wrapper.secure_setoutput(OutputType, MyErrorStringBuffer, BufferLength)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releasing comes first because ReleaseLicenses runs ProcessError, which reads the buffer
        ' freed just below.
        ReleaseLicenses()
        If MyErrorStringBuffer <> IntPtr.Zero Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(MyErrorStringBuffer)
        End If
    End Sub

    Public ReadOnly Property LastReturnCode As ReturnCode
        Get
            Return MyLastReturnCode
        End Get
    End Property

    Public ReadOnly Property LastErrorMessage As String
        Get
            Return MyLastErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' On failure, the message is read as an ANSI string up to the first null byte in the buffer.
    ''' On success, the message is cleared so an old failure text does not outlive a later success.
    ''' </summary>
    Private Sub ProcessError(ReturnedCode As ReturnCode)
        If ReturnedCode = ReturnCode.SUCCESS Then
            MyLastErrorMessage = String.Empty
        Else
            MyLastErrorMessage = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(MyErrorStringBuffer)
        End If
        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(String.Empty)
    End Sub

    Public Function ReleaseLicenses() As ReturnCode
        If Is64Bit Then
            MyLastReturnCode = CType(Secure64Wrapper.secure_release(), ReturnCode)
        Else
            MyLastReturnCode = CType(Secure32Wrapper.secure_release(), ReturnCode)
        End If
        ProcessError(MyLastReturnCode)
        Return MyLastReturnCode
    End Function

    ''' <summary>
    ''' This asks for a license with multiplier 1.0 and every count, option and handshake argument
    ''' at zero. Any values the library writes back stay in local variables and are not returned.
    ''' </summary>
    Public Function GetMainLicense() As ReturnCode
        Dim Multiplier As Single = 1.0
        ' One variable is passed ByRef for all seven UInteger arguments.
        Dim Zero As UInteger = 0
        If Is64Bit Then
            MyLastReturnCode = CType(Secure64Wrapper.secure_getresources(Multiplier, Zero, Zero, Zero, Zero, Zero, Zero, Zero), ReturnCode)
        Else
            MyLastReturnCode = CType(Secure32Wrapper.secure_getresources(Multiplier, Zero, Zero, Zero, Zero, Zero, Zero, Zero), ReturnCode)
        End If
        ProcessError(MyLastReturnCode)
        Return MyLastReturnCode
    End Function

    ''' <summary>
    ''' Every argument is ByRef, so the caller's variables carry the requested values in and receive
    ''' whatever the library writes back. The return code is also kept in LastReturnCode.
    ''' </summary>
    Public Function GetResources(ByRef Multiplier As Single, ByRef NumberOfGridBlocks As UInteger, ByRef NumberOfThreads As UInteger,
                                 ByRef NumberOfWells As UInteger, ByRef WaitTime As UInteger, ByRef Options As UInteger, ByRef Handshake1 As UInteger, ByRef Handshake2 As UInteger) As ReturnCode
        If Is64Bit Then
            MyLastReturnCode = CType(Secure64Wrapper.secure_getresources(Multiplier, NumberOfGridBlocks, NumberOfThreads, NumberOfWells, WaitTime, Options, Handshake1, Handshake2), ReturnCode)
        Else
            MyLastReturnCode = CType(Secure32Wrapper.secure_getresources(Multiplier, NumberOfGridBlocks, NumberOfThreads, NumberOfWells, WaitTime, Options, Handshake1, Handshake2), ReturnCode)
        End If
        ProcessError(MyLastReturnCode)
        Return MyLastReturnCode
    End Function

    ''' <summary>
    ''' The handshake is passed ByRef, so the library can replace the caller's value. A failure such
    ''' as BADUPDATEHANDSHAKE shows up in both the returned code and LastErrorMessage.
    ''' </summary>
    Public Function Update(ByRef Handshake As UInteger) As ReturnCode
        If Is64Bit Then
            MyLastReturnCode = CType(Secure64Wrapper.secure_update(Handshake), ReturnCode)
        Else
            MyLastReturnCode = CType(Secure32Wrapper.secure_update(Handshake), ReturnCode)
        End If
        ProcessError(MyLastReturnCode)
        Return MyLastReturnCode
    End Function

    ''' <summary>
    ''' This first asks the library how many lines there are, then fetches each line by its
    ''' zero-based index into a reused buffer.
    ''' </summary>
    Public ReadOnly Property Copyright As String()
        Get
            Dim Lines As New Generic.List(Of String)
            Dim NumberOfLines As UInteger = 0
            If Is64Bit Then
                Secure64Wrapper.secure_getnumberofcopyrightlines(NumberOfLines)
            Else
                Secure32Wrapper.secure_getnumberofcopyrightlines(NumberOfLines)
            End If
            ' Capacity 256 is passed as the buffer size on every call, so the library knows how
            ' many characters it may write. A longer line comes back limited to that size.
            Dim aBuffer As New System.Text.StringBuilder(256)
            For i As UInteger = 0 To NumberOfLines - 1
                Dim NotTruncated As UInteger = 0
                Dim BufferSize As UInteger = CType(aBuffer.Capacity, UInteger)
                If Is64Bit Then
                    Secure64Wrapper.secure_getcopyrightline(i, NotTruncated, aBuffer, BufferSize)
                Else
                    Secure32Wrapper.secure_getcopyrightline(i, NotTruncated, aBuffer, BufferSize)
                End If
                ' ToString copies the buffer's current text, so reusing the same StringBuilder on
                ' the next pass does not change lines already added.
                Lines.Add(aBuffer.ToString)
            Next
            ProcessError(ReturnCode.SUCCESS)
            Return Lines.ToArray
        End Get
    End Property

    ''' <summary>
    ''' This is Shared and does not touch LastReturnCode or LastErrorMessage; the seed is passed
    ''' ByRef, so the library can change the caller's variable.
    ''' </summary>
    Public Shared Function CalculateChecksum(ByRef nSeed As UInteger, ByVal szSource As String) As UInteger
        If Is64Bit Then
            Return Secure64Wrapper.secure_calculatechecksum(nSeed, szSource)
        Else
            Return Secure32Wrapper.secure_calculatechecksum(nSeed, szSource)
        End If
    End Function

    ''' <summary>
    ''' Like CalculateChecksum, this passes its argument ByRef and leaves instance state untouched.
    ''' </summary>
    Public Shared Function EncryptChecksum(ByRef plainSource As UInteger) As UInteger
        If Is64Bit Then
            Return Secure64Wrapper.secure_ecs(plainSource)
        Else
            Return Secure32Wrapper.secure_ecs(plainSource)
        End If
    End Function

    ''' <summary>
    ''' Declarations for the 32-bit DLL. P/Invoke loads a DLL only on the first call into it, so a
    ''' 64-bit process never loads this one.
    ''' </summary>
    Private Class Secure32Wrapper
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Function secure_identify(ApplicationName As String, ApplicationVersion As String, ApplicationNameLength As UInteger, ApplicationVersionLength As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Function secure_getresources(ByRef Multiplier As Single, ByRef NumberOfGridBlocks As UInteger, ByRef NumberOfThreads As UInteger,
                                           ByRef NumberOfWells As UInteger, ByRef WaitTime As UInteger, ByRef Options As UInteger, ByRef Handshake1 As UInteger, ByRef Handshake2 As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Function secure_update(ByRef HandshakeValue As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Function secure_release() As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Sub secure_getnumberofcopyrightlines(ByRef NumberOfLines As UInteger)
End Sub
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Sub secure_getcopyrightline(ByRef LineNumber As UInteger, ByRef ActualLength As UInteger, Buffer As System.Text.StringBuilder, ByRef BufferSize As UInteger)
End Sub
''' <summary>
''' OutputType goes by reference while the buffer pointer and length go by value.
''' </summary>
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Function secure_setoutput(ByRef OutputType As UInteger, BufferInUnmanagedMemory As IntPtr, BufferLength As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Function secure_calculatechecksum(ByRef Seed As UInteger, Source As String) As UInteger
End Function
<Runtime.InteropServices.DllImport("cmgsecure32.dll")>
Public Shared Function secure_ecs(ByRef PlainSource As UInteger) As UInteger
End Function
End Class

''' <summary>
''' These signatures are identical to Secure32Wrapper and differ only in the DLL name, so a
''' signature change must be made in both classes.
''' </summary>
Private Class Secure64Wrapper
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Function secure_identify(ApplicationName As String, ApplicationVersion As String, ApplicationNameLength As UInteger, ApplicationVersionLength As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Function secure_getresources(ByRef Multiplier As Single, ByRef NumberOfGridBlocks As UInteger, ByRef NumberOfThreads As UInteger,
                                           ByRef NumberOfWells As UInteger, ByRef WaitTime As UInteger, ByRef Options As UInteger, ByRef Handshake1 As UInteger, ByRef Handshake2 As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Function secure_update(ByRef HandshakeValue As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Function secure_release() As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Sub secure_getnumberofcopyrightlines(ByRef NumberOfLines As UInteger)
End Sub
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Sub secure_getcopyrightline(ByRef LineNumber As UInteger, ByRef ActualLength As UInteger, Buffer As System.Text.StringBuilder, ByRef BufferSize As UInteger)
End Sub
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Function secure_setoutput(ByRef OutputType As UInteger, BufferInUnmanagedMemory As IntPtr, BufferLength As UInteger) As Integer
End Function
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Function secure_calculatechecksum(ByRef Seed As UInteger, Source As String) As UInteger
End Function
<Runtime.InteropServices.DllImport("cmgsecure64.dll")>
Public Shared Function secure_ecs(ByRef PlainSource As UInteger) As UInteger
End Function
End Class

End Class

End Namespace
