' Escapes and unescapes titles in the _xHHHH_ form. TitleEncode rewrites every space, &, ( and ),
' plus a leading digit. TitleDecode turns each _xHHHH_ run back into its character. Both collect
' regex matches from the input and hand each match to changeCharacter, which replaces only the
' first remaining occurrence, so each match rewrites one occurrence.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Text.RegularExpressions


Public Class XmlConvert
    ''' <summary>
    ''' The private constructor means the class is used only through its shared functions.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function TitleEncode(ByVal title As String) As String
        ' Empty string in parameter
        If title = "" Then Return ""

        Dim flagExp As New Regex("[ &()]", RegexOptions.None)
        Dim ue As New System.Text.UnicodeEncoding()

        Dim flagMatch As Match
        Dim flag As String
        Dim replace As String

        ' Replace chars which must be escaped
        If flagExp.IsMatch(title) Then
            For Each flagMatch In flagExp.Matches(title)

                flag = flagMatch.Value
                ' The escape is the hex of the first byte of the character's UTF-16 little-endian
                ' encoding. A space gives 20 and so "_x0020_", which turns "a b" into "a_x0020_b".
                replace = "_x00" & Hex(ue.GetBytes(flag)(0)) & "_"

                title = changeCharacter(title, flag, replace, True)
            Next
        End If
        ' Replace number, which is first character
        flag = Left(title, 1) ' get first
        ' A leading digit is escaped too. For example, "1ab" has first byte 31 and becomes
        ' "_x0031_ab". The search starts at position 1, so only that leading digit changes.
        If Char.IsNumber(flag, 0) Then

            replace = "_x00" & Hex(ue.GetBytes(flag)(0)) & "_"
            title = changeCharacter(title, flag, replace, True)
        End If

        Return title
    End Function

    Public Shared Function TitleDecode(ByVal title As String) As String
        ' Empty input
        If title = "" Then Return ""

        Dim replaceExp As New Regex("_x[\dA-Fa-f]{4}_", RegexOptions.None)
        Dim replaceMatch As Match
        Dim replace As String
        Dim hexValue As String

        ' Replace exist URL encoding
        If replaceExp.IsMatch(title) Then
            For Each replaceMatch In replaceExp.Matches(title)

                replace = replaceMatch.Value
                ' Mid from position 3 takes the four hex digits. For example, "_x0020_" gives
                ' "&H0020", CInt reads 32, and ChrW yields a space.
                hexValue = "&H" & Mid(replace, 3, 4)
                replace = ChrW(CInt(hexValue))
                ' The matches come from the title as it was first given, and each pass replaces
                ' the earliest remaining copy of that exact text.
                title = changeCharacter(title, replaceMatch.Value, replace, True)
            Next
        End If

        Return title
    End Function
    ''' <summary>
    ''' Replaces searchString with replaceString using 1-based InStr and Mid positions. With
    ''' onlyFirst set, it stops after the first occurrence that is actually replaced.
    ''' </summary>
    Private Shared Function changeCharacter(ByVal text As String, ByVal searchString As String, _
                                      ByVal replaceString As String, ByVal onlyFirst As Boolean) As String
        Dim change As Boolean
        Dim flag As Boolean
        Dim startIndex As Integer = 1
        Dim foundIndex As Integer

        Do
            change = True
            foundIndex = InStr(startIndex, text, searchString) ' находим флаг
            If foundIndex <> 0 Then
                ' "&" исключили из выполнения из-за &amp;
                If searchString = "&" Then
                    ' An & that starts "&amp;" is left unchanged.
                    If InStr(startIndex, text, "&amp;") = foundIndex Then
                        ' Change nit need
                        change = False
                        startIndex = (foundIndex + Len("&amp;"))
                    End If
                End If

                If change Then

                    text = Mid(text, 1, foundIndex - 1) & _
                           replaceString & _
                           Mid(text, foundIndex + Len(searchString))
                    ' Resuming after the inserted text keeps the search from matching again inside
                    ' the replacement.
                    startIndex = foundIndex + Len(replaceString)
                End If

                ' A skipped "&amp;" does not count as the first occurrence, so the search goes on.
                flag = Not onlyFirst Or Not change
            Else
                ' When no further occurrence is found, the loop ends whatever onlyFirst is.
                flag = False
            End If
        Loop While flag

        Return text
    End Function
End Class
