Imports System.Runtime.InteropServices

''' <summary>
''' The stand-in's side of Windows authentication: accepts the Kerberos (SPNEGO) token that SqlClient
''' sends in LOGIN7 for Integrated Security, through the machine's GSSAPI library and the keytab that
''' KRB5_KTNAME names, and tells the client principal it proves.
''' </summary>
Public Class Kerberos
    Implements IDisposable

    <StructLayout(LayoutKind.Sequential)>
    Private Structure GssBuffer
        Public Length As IntPtr
        Public Value As IntPtr
    End Structure

    Private Declare Function gss_accept_sec_context Lib "libgssapi_krb5.so.2" (ByRef Minor As UInteger, ByRef Context As IntPtr, ByVal Credential As IntPtr, ByRef Input As GssBuffer, ByVal Bindings As IntPtr, ByRef Name As IntPtr, ByVal Mechanism As IntPtr, ByRef Output As GssBuffer, ByVal Flags As IntPtr, ByVal Time As IntPtr, ByVal Delegated As IntPtr) As UInteger
    Private Declare Function gss_display_name Lib "libgssapi_krb5.so.2" (ByRef Minor As UInteger, ByVal Name As IntPtr, ByRef Output As GssBuffer, ByVal NameType As IntPtr) As UInteger
    Private Declare Function gss_release_buffer Lib "libgssapi_krb5.so.2" (ByRef Minor As UInteger, ByRef Buffer As GssBuffer) As UInteger
    Private Declare Function gss_release_name Lib "libgssapi_krb5.so.2" (ByRef Minor As UInteger, ByRef Name As IntPtr) As UInteger
    Private Declare Function gss_delete_sec_context Lib "libgssapi_krb5.so.2" (ByRef Minor As UInteger, ByRef Context As IntPtr, ByVal Output As IntPtr) As UInteger

    Private Context As IntPtr

    ''' <summary>The principal the client proved, once Accept has completed.</summary>
    Public User As String

    ''' <summary>
    ''' Takes the client's token and gives the one to send back (or Nothing). Complete tells whether
    ''' the client is authenticated; a token that GSSAPI refuses raises an exception.
    ''' </summary>
    Public Function Accept(ByVal Token As Byte(), ByRef Complete As Boolean) As Byte()
        Dim Minor As UInteger, Name As IntPtr
        Dim Input As New GssBuffer With {.Length = New IntPtr(Token.Length), .Value = Marshal.AllocHGlobal(Token.Length)}
        Dim Output As New GssBuffer
        Try
            Marshal.Copy(Token, 0, Input.Value, Token.Length)
            Dim Major As UInteger = gss_accept_sec_context(Minor, Context, IntPtr.Zero, Input, IntPtr.Zero, Name, IntPtr.Zero, Output, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
            If Major > 1 Then Throw New InvalidOperationException(String.Format("GSSAPI refused the token (major {0:X}, minor {1})", Major, Minor))
            Complete = (Major = 0)
            If Complete Then
                Dim Display As New GssBuffer
                gss_display_name(Minor, Name, Display, IntPtr.Zero)
                User = Marshal.PtrToStringAnsi(Display.Value, Display.Length.ToInt32())
                gss_release_buffer(Minor, Display)
                gss_release_name(Minor, Name)
            End If
            If Output.Length = IntPtr.Zero Then Return Nothing
            Dim Reply As Byte() = New Byte(Output.Length.ToInt32() - 1) {}
            Marshal.Copy(Output.Value, Reply, 0, Reply.Length)
            gss_release_buffer(Minor, Output)
            Return Reply
        Finally
            Marshal.FreeHGlobal(Input.Value)
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim Minor As UInteger
        If Context <> IntPtr.Zero Then gss_delete_sec_context(Minor, Context, IntPtr.Zero)
        Context = IntPtr.Zero
    End Sub

End Class
