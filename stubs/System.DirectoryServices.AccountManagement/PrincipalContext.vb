' Stand-in for System.DirectoryServices.AccountManagement and the Active Directory domain
' controller behind it, which Mono does not ship and which cannot be had here. It answers from
' accounts.txt beside its dll, and holds only the members that the login page calls.

Namespace System.DirectoryServices.AccountManagement

    Public Enum ContextType
        Domain
    End Enum

    ''' <summary>
    ''' One domain's accounts. Domain and user names compare without case, passwords exactly.
    ''' </summary>
    Public Class PrincipalContext
        Implements IDisposable

        Private ReadOnly domainName As String

        Public Sub New(contextType As ContextType, name As String)
            domainName = name
        End Sub

        Public Function ValidateCredentials(userName As String, password As String) As Boolean
            Dim account As String = domainName & "\" & userName
            For Each line As String In File.ReadAllLines(AccountsPath())
                Dim fields As String() = line.Split(New Char() {" "c}, 2)
                If fields.Length = 2 AndAlso String.Equals(fields(0), account, StringComparison.OrdinalIgnoreCase) Then
                    Return fields(1) = password
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' CodeBase rather than Location: a web site runs a shadow copy of its bin folder, and the
        ''' accounts file stays beside the original.
        ''' </summary>
        Private Shared Function AccountsPath() As String
            Dim dll As String = New Uri(GetType(PrincipalContext).Assembly.CodeBase).LocalPath
            Return Path.Combine(Path.GetDirectoryName(dll), "accounts.txt")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
