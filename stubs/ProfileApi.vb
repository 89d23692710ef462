Imports System.IO
Imports System.Text

' Stand-in for the two Windows profile API calls of kernel32 (GetPrivateProfileString /
' WritePrivateProfileString), which can't be had here: a small managed .ini reader and writer
' with the same parameters and return values.
Public Module ProfileApi

    ' Copies the value of lpKeyName in section lpAppName (else lpDefault) into lpReturnedString,
    ' at most nSize - 1 characters, and returns the number of characters copied.
    Public Function GetPrivateProfileString(lpAppName As String, lpKeyName As String, lpDefault As String,
                                            lpReturnedString As StringBuilder, nSize As Integer, lpFileName As String) As Integer
        Dim strValue As String = lpDefault
        Dim strSection As String = ""
        If File.Exists(lpFileName) Then
            For Each strLine As String In File.ReadAllLines(lpFileName, Encoding.UTF8)
                strLine = strLine.Trim
                If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                    strSection = strLine.Substring(1, strLine.Length - 2).Trim
                ElseIf String.Equals(strSection, lpAppName, StringComparison.OrdinalIgnoreCase) AndAlso strLine.Contains("=") AndAlso
                       String.Equals(strLine.Split("="c)(0).Trim, lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                    strValue = strLine.Substring(strLine.IndexOf("="c) + 1).Trim
                    Exit For
                End If
            Next
        End If
        If strValue.Length > nSize - 1 Then strValue = strValue.Substring(0, nSize - 1)
        lpReturnedString.Clear()
        lpReturnedString.Append(strValue)
        Return strValue.Length
    End Function

    ' Sets lpKeyName in section lpAppName to lpString, adding the section or key where missing.
    ' Returns non-zero on success and 0 on failure.
    Public Function WritePrivateProfileString(lpAppName As String, lpKeyName As String, lpString As String, lpFileName As String) As Integer
        Dim lstLines As New List(Of String)
        Dim intSection As Integer = -1
        Dim intInsert As Integer = -1
        Try
            If File.Exists(lpFileName) Then lstLines.AddRange(File.ReadAllLines(lpFileName, Encoding.UTF8))
            For i As Integer = 0 To lstLines.Count - 1
                Dim strLine As String = lstLines(i).Trim
                If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                    If intSection >= 0 Then Exit For
                    If String.Equals(strLine.Substring(1, strLine.Length - 2).Trim, lpAppName, StringComparison.OrdinalIgnoreCase) Then
                        intSection = i
                        intInsert = i + 1
                    End If
                ElseIf intSection >= 0 AndAlso strLine.Contains("=") AndAlso
                       String.Equals(strLine.Split("="c)(0).Trim, lpKeyName, StringComparison.OrdinalIgnoreCase) Then
                    lstLines(i) = lpKeyName & "=" & lpString
                    File.WriteAllLines(lpFileName, lstLines, Encoding.UTF8)
                    Return 1
                ElseIf intSection >= 0 AndAlso strLine.Length > 0 Then
                    intInsert = i + 1
                End If
            Next
            If intSection < 0 Then
                lstLines.Add("[" & lpAppName & "]")
                intInsert = lstLines.Count
            End If
            lstLines.Insert(intInsert, lpKeyName & "=" & lpString)
            File.WriteAllLines(lpFileName, lstLines, Encoding.UTF8)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Module
