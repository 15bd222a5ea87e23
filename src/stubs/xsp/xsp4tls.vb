' Web server fix (stand-in). Debian 12's xsp4.exe names five types of Mono.Security.Protocol.Tls that
' Mono 6.8 removed, so it stops with a TypeLoadException. This assembly holds them (only --https would
' use them, so they refuse) and its Main writes a copy of xsp4.exe whose references to them point here.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports Mono.Cecil

Namespace Mono.Security.Protocol.Tls
    ''' <summary>
    ''' Only the names of these types and members need to match the references that Main redirects
    ''' here; the numbers are kept exactly as written.
    ''' </summary>
    Public Enum SecurityProtocolType
        [Default] = &HC0000000
        Ssl2 = 12
        Ssl3 = 48
        Tls = 192
    End Enum

    ''' <summary>
    ''' The delegate signatures give the redirected references types of the expected shape.
    ''' </summary>
    Public Delegate Function PrivateKeySelectionCallback(ByVal certificate As X509Certificate, ByVal targetHost As String) As AsymmetricAlgorithm
    Public Delegate Function CertificateValidationCallback(ByVal certificate As X509Certificate, ByVal certificateErrors As Integer()) As Boolean

    ''' <summary>
    ''' Every member that would move data throws the exception from Rechazar, so any use fails at
    ''' its first call.
    ''' </summary>
    Public MustInherit Class SslStreamBase
        Inherits Stream

        ''' <summary>
        ''' It returns the exception instead of throwing it, so each call site reads Throw
        ''' Rechazar() and the compiler sees that the member ends there.
        ''' </summary>
        Protected Shared Function Rechazar() As NotSupportedException
            Return New NotSupportedException("TLS is not available in this server")
        End Function

        Public ReadOnly Property CipherStrength() As Integer
            Get
                Throw Rechazar()
            End Get
        End Property

        Public ReadOnly Property KeyExchangeStrength() As Integer
            Get
                Throw Rechazar()
            End Get
        End Property

        ''' <summary>
        ''' Reporting False for read, seek and write tells Stream callers up front that no I/O is
        ''' possible.
        ''' </summary>
        Public Overrides ReadOnly Property CanRead As Boolean = False
        Public Overrides ReadOnly Property CanSeek As Boolean = False
        Public Overrides ReadOnly Property CanWrite As Boolean = False

        Public Overrides ReadOnly Property Length As Long
            Get
                Throw Rechazar()
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Throw Rechazar()
            End Get
            Set(ByVal value As Long)
                Throw Rechazar()
            End Set
        End Property

        Public Overrides Sub Flush()
            Throw Rechazar()
        End Sub

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw Rechazar()
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Throw Rechazar()
        End Sub

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Throw Rechazar()
        End Function

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw Rechazar()
        End Function
    End Class

    ''' <summary>
    ''' The constructor throws, so no instance is ever created; the two properties only give the
    ''' type the members callers name.
    ''' </summary>
    Public Class SslServerStream
        Inherits SslStreamBase

        Public Property PrivateKeyCertSelectionDelegate As PrivateKeySelectionCallback
        Public Property ClientCertValidationDelegate As CertificateValidationCallback

        Public Sub New(ByVal stream As Stream, ByVal certificate As X509Certificate, ByVal clientCertificateRequired As Boolean, ByVal ownsStream As Boolean)
            Throw Rechazar()
        End Sub
    End Class
End Namespace

Module xsp4tls
    ''' <summary>Copies /usr/lib/mono/4.5/xsp4.exe beside this assembly with its TLS type references pointed here</summary>
    Sub Main()
        ' The rewritten executable is written into the folder this assembly was loaded from.
        Dim carpeta As String = Path.GetDirectoryName(GetType(xsp4tls).Assembly.Location)
        Dim modulo As ModuleDefinition = ModuleDefinition.ReadModule("/usr/lib/mono/4.5/xsp4.exe")
        ' The reference is built from this assembly's own full name, so the rewritten executable
        ' loads this very assembly for the redirected types.
        Dim propio As AssemblyNameReference = AssemblyNameReference.Parse(GetType(xsp4tls).Assembly.FullName)
        ' Adding it to the reference table first gives the scopes set below an assembly listed in
        ' the module.
        modulo.AssemblyReferences.Add(propio)
        For Each tipo As TypeReference In modulo.GetTypeReferences()
            ' Only references in that namespace move; every other type reference keeps its
            ' original scope.
            If tipo.Namespace = "Mono.Security.Protocol.Tls" Then tipo.Scope = propio
        Next
        ' The source under /usr/lib is only read; the result is a new file with the same name
        ' beside this assembly.
        modulo.Write(Path.Combine(carpeta, "xsp4.exe"))
    End Sub
End Module
