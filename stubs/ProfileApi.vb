Imports System.IO
Imports System.Text

' Stand-in for the two Windows profile API calls of kernel32 (GetPrivateProfileString /
' WritePrivateProfileString), which can't be had here: a small managed .ini reader and writer
' with the same parameters and return values.
Public Module ProfileApi

    ' Index of the line "key=..." in section lpAppName, or -1; intSection is the section's line, or -1.
    Private Function Find_Key(lstLines As List(Of String), lpAppName As String, lpKeyName As String, ByRef intSection As Integer) As Integer
        Dim strSection As String = Nothing
        intSection = -1
        For i As Integer = 0 To lstLines.Count - 1
            Dim strLine As String = lstLines(i).Trim
            If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                strSection = strLine.Trim("["c, "]"c).Trim
                If String.Equals(strSection, lpAppName, StringComparison.OrdinalIgnoreCase) Then intSection = i
            ElseIf String.Equals(strSection, lpAppName, StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(strLine.Split("="c)(0).Trim, lpKeyName, StringComparison.OrdinalIgnoreCase) AndAlso strLine.Contains("=") Then
                Return i
            End If
        Next
        Return -1
    End Function

    Private Function Read_Lines(lpFileName As String) As List(Of String)
        If File.Exists(lpFileName) = False Then Return New List(Of String)
        Return File.ReadAllLines(lpFileName, Encoding.UTF8).ToList
    End Function

    ' Copies the value of lpKeyName in section lpAppName (else lpDefault) into lpReturnedString,
    ' at most nSize - 1 characters, and returns the number of characters copied.
    Public Function GetPrivateProfileString(lpAppName As String, lpKeyName As String, lpDefault As String,
                                            lpReturnedString As StringBuilder, nSize As Integer, lpFileName As String) As Integer
        Dim lstLines As List(Of String) = Read_Lines(lpFileName)
        Dim intKey As Integer = Find_Key(lstLines, lpAppName, lpKeyName, Nothing)
        Dim strValue As String = lpDefault
        If intKey >= 0 Then strValue = lstLines(intKey).Substring(lstLines(intKey).IndexOf("="c) + 1).Trim
        If strValue.Length > nSize - 1 Then strValue = strValue.Substring(0, nSize - 1)
        lpReturnedString.Clear().Append(strValue)
        Return strValue.Length
    End Function

    ' Sets lpKeyName in section lpAppName to lpString, adding the section or key where missing.
    ' Returns non-zero on success and 0 on failure.
    Public Function WritePrivateProfileString(lpAppName As String, lpKeyName As String, lpString As String, lpFileName As String) As Integer
        Dim intSection As Integer
        Try
            Dim lstLines As List(Of String) = Read_Lines(lpFileName)
            Dim intKey As Integer = Find_Key(lstLines, lpAppName, lpKeyName, intSection)
            If intKey >= 0 Then
                lstLines(intKey) = lpKeyName & "=" & lpString
            Else
                If intSection < 0 Then
                    lstLines.Add("[" & lpAppName & "]")
                    intSection = lstLines.Count - 1
                End If
                lstLines.Insert(intSection + 1, lpKeyName & "=" & lpString)
            End If
            File.WriteAllLines(lpFileName, lstLines)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Module
