Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Token replacement for the SQL and display templates (@f, @1...@9, @l, @true, @false).
''' Tokens match without regard to case.
''' </summary>
Friend NotInheritable Class C4Text

    ''' <summary>
    ''' When True a token matches only where no letter or digit follows it; when False any
    ''' occurrence matches.
    ''' </summary>
    Public Shared Property TokensUseDelimiters As Boolean

    ''' <summary>
    ''' Replaces every occurrence of the token in the target and returns the number of replacements.
    ''' </summary>
    Public Shared Function ReplaceToken(ByVal token As String, ByVal replacement As String, ByVal target As StringBuilder) As Integer
        Dim text As String = target.ToString
        Dim count As Integer = ReplaceToken(token, replacement, text)
        If count > 0 Then target.Clear().Append(text)
        Return count
    End Function

    Public Shared Function ReplaceToken(ByVal token As String, ByVal replacement As String, ByRef target As String) As Integer
        If String.IsNullOrEmpty(token) OrElse target Is Nothing Then Return 0
        Dim pattern As String = Regex.Escape(token)
        If TokensUseDelimiters Then pattern &= "(?![A-Za-z0-9_])"
        Dim count As Integer = 0
        target = Regex.Replace(target, pattern,
                               Function(m As Match)
                                   count += 1
                                   Return replacement
                               End Function, RegexOptions.IgnoreCase)
        Return count
    End Function

End Class
