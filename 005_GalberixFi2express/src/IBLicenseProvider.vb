Imports System, System.IO, System.Text, System.Reflection, System.Security.Cryptography, _
System.Runtime.InteropServices, System.Threading, System.Xml, System.Xml.Serialization, System.ComponentModel

Public Class IBLicenseProvider

    <DllImport("DecLib.dll", CallingConvention:=CallingConvention.Cdecl, entrypoint:="?Decrypt@SecurityFunctions@@YAXPAEH00H@Z")> _
    Private Shared Sub dllDecrypt(ByVal decstr() As Byte, ByVal size As Int32, _
             ByVal outstr() As Byte, ByVal pubkey() As Byte, ByVal publen As Int32)
    End Sub

    <DllImport("DecLibx64.dll", CallingConvention:=CallingConvention.Cdecl, entrypoint:="?Decrypt@SecurityFunctions@@YAXPEAEH00H@Z")> _
    Private Shared Sub dllDecryptx64(ByVal decstr() As Byte, ByVal size As Int32, _
             ByVal outstr() As Byte, ByVal pubkey() As Byte, ByVal publen As Int32)
    End Sub

    Private Shared ReadOnly Property PubKey() As String
        Get
            Return "uX81245!svse"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no license file exists. Throws LicenseException if decryption or
    ''' parsing fails.
    ''' </summary>
    Public Shared Function GetLicense() As IBLicense
        ' Gets license
        If Not File.Exists(Settings.LicensePath) Then Return Nothing


        Dim decstr() As Byte = File.ReadAllBytes(Settings.LicensePath)
        ' A VB array bound is the last index, so this buffer is one byte longer than the
        ' input, e.g. 100 bytes read gives 101.
        Dim sd(decstr.Length) As Byte
        Dim pub = PubKey()


        Try
            ' An 8-byte pointer means a 64-bit process, which needs the x64 library. Loading
            ' the wrong bitness fails.
            If IntPtr.Size > 4 Then
                ' The key length is the character count, which equals the byte count because
                ' ASCII uses one byte per character.
                dllDecryptx64(decstr, decstr.Length, sd, Encoding.ASCII.GetBytes(pub), pub.Length)
            Else
                dllDecrypt(decstr, decstr.Length, sd, Encoding.ASCII.GetBytes(pub), pub.Length)
            End If
        Catch ex As Exception
            ' Any failure of the native call, including a missing DLL, becomes this exception,
            ' and the original exception is not attached.
            Throw New LicenseException(Nothing, Nothing, "Gick inte att dekryptera licensen", Nothing)
        End Try

        Dim license As IBLicense = Nothing
        Dim msr As New MemoryStream(sd)
        Dim xs As New XmlSerializer(GetType(IBLicense))
        Try
            license = CType(xs.Deserialize(msr), IBLicense)
        Catch ex As Exception
            Throw New LicenseException(Nothing, Nothing, "Ingen giltig licens hittades", Nothing)
        End Try

        msr.Close()
        Return license

    End Function

    ''' <summary>
    ''' True only when the file exists, decrypts and parses. Those failures throw rather than
    ''' return False.
    ''' </summary>
    Public Shared Function ValidateLicens() As Boolean

        Return Not (GetLicense() Is Nothing)

    End Function

End Class
