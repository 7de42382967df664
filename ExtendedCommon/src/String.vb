' Shared text helpers that split identifiers into words, form simple English plurals, test single
' characters for vowels and count substring occurrences. Each function stands alone. The only
' shared state is the vowel list, which is built on first use.
Imports System.Text

Public NotInheritable Class [String]

    ''' <summary>
    ''' Filled by CharIsEnglishVowel on its first call and reused on later calls.
    ''' </summary>
    Private Shared VowelList As Specialized.StringCollection

#Region " English Grammar "

    Public Shared Function Camel2Sentence(ByVal text As String) As String

        If String.IsNullOrEmpty(text) Then Return text

        Dim sb As New StringBuilder
        Dim prev As Char = Nothing
        Dim current As Char
        For Each current In text
            ' A space goes only where a capital follows a non-capital. Because prev starts as
            ' Nothing, the first character never gets one. For example, "camelCaseText" becomes
            ' "camel Case Text", while the run in "HTTPServer" stays unsplit.
            If Char.IsUpper(current) AndAlso prev <> Nothing AndAlso Not Char.IsUpper(prev) Then
                sb.Append(" ")
            End If
            sb.Append(current)
            prev = current
        Next
        Return sb.ToString

    End Function

    Public Shared Function EnglishPlural(ByVal word As String) As String

        If String.IsNullOrEmpty(word) Then Return word
        ' The final character picks the rule, and its case sets the suffix's case: "city" becomes
        ' "cities", "BOX" becomes "BOXES" and "dog" becomes "dogs".
        Dim suffix As String = word.Substring(word.Length - 1)
        Dim isUpper As Boolean = Char.IsUpper(word, word.Length - 1)

        If suffix = "y" Then
            Return word.Substring(0, word.Length - 1) & "ies"
        ElseIf suffix = "Y" Then
            Return word.Substring(0, word.Length - 1) & "IES"
        ElseIf suffix = "S" Or suffix = "X" Or suffix = "O" Or suffix = "W" Then
            Return word & "ES"
        ElseIf suffix = "s" Or suffix = "x" Or suffix = "o" Or suffix = "w" Then
            Return word & "es"
        Else
            If isUpper Then Return word & "S" Else Return word & "s"
        End If

    End Function

    Public Shared Function CharIsEnglishVowel(ByVal [char] As String) As Boolean

        ' In VB, comparing a string to Nothing is true for both null and "", so either one returns
        ' False.
        If [char] = Nothing Then
            Return False
        ElseIf [char].Length > 1 Then
            Throw New ArgumentException("char must be a single character", "char")
        Else
            If VowelList Is Nothing Then
                VowelList = New Specialized.StringCollection
                VowelList.Add("a")
                VowelList.Add("e")
                VowelList.Add("i")
                VowelList.Add("o")
                VowelList.Add("u")
                VowelList.Add("A")
                VowelList.Add("E")
                VowelList.Add("I")
                VowelList.Add("O")
                VowelList.Add("U")
            End If
            ' The match is case-sensitive, which is why both cases are listed.
            Return VowelList.Contains([char])
        End If

    End Function

#End Region

    Public Shared Function CountInstances(ByVal text As String, ByVal value As String) As Integer

        ' An empty value is rejected too, since dividing by its length would divide by zero.
        If String.IsNullOrEmpty(value) Then
            Throw New ArgumentNullException("value")
        End If
        If String.IsNullOrEmpty(text) Then Return 0
        Dim countText, countValue, diff As Integer
        countText = text.Length
        ' Replace removes every non-overlapping occurrence from left to right, and the removed
        ' length divided by value.Length gives the count. For example, "abcabc" with "bc" gives
        ' (6-2)/2 = 2, and the quotient is always whole.
        diff = text.Replace(value, "").Length
        countValue = value.Length
        Return CType((countText - diff) / countValue, Integer)

    End Function

End Class
