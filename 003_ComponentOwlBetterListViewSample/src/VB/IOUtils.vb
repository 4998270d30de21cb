' Holds shared helpers for the samples. One helper formats a byte count in its largest fitting
' unit. The other puts a path into a single comparable form: one separator style, no trailing or
' doubled separators, and optionally upper case.
Imports System
Imports System.IO
Imports ComponentOwl.BetterListView
Imports ComponentOwl.BetterListView.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

  ' Helper functionality used by some samples.

  Friend NotInheritable Class IOUtils
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Picks the largest unit not above size and always prints two decimals through N2. For
    ''' example, 1536 is below MB, so 1536 / 1024 = 1.5 gives "1.50 KB", and 2048 divides evenly,
    ''' giving "2.00 KB". Negative sizes fall into the B branch.
    ''' </summary>
    Public Shared Function GetSizeString(size As Long) As String
      Const B As Long = 1L
      Const KB As Long = 1L * 1024L
      Const MB As Long = 1L * 1024L * 1024L
      Const GB As Long = 1L * 1024L * 1024L * 1024L
      Dim factor As Long = 1L
      Dim suffix As String = ""
      If size < KB Then
        factor = B
        suffix = "B"
      ElseIf size < MB Then
        factor = KB
        suffix = "KB"
      ElseIf size < GB Then
        factor = MB
        suffix = "MB"
      Else
        factor = GB
        suffix = "GB"
      End If
      ' An exact multiple is rounded to a whole number, and anything else is rounded to two places
      ' before formatting.
      If size Mod factor = 0 Then
        Return String.Format("{0:N2} {1}", Math.Round(CDbl(size) / CDbl(factor), 0), suffix)
      End If
      Return String.Format("{0:N2} {1}", Math.Round(CDbl(size) / CDbl(factor), 2), suffix)
    End Function

    ''' <summary>
    ''' Expects a non-null path that is not empty after trimming, since the last character is
    ''' indexed. On Windows, "a//b/" becomes "a\\b\", then "a\\b", then "a\b", and "A\B" when not
    ''' case-sensitive.
    ''' </summary>
    Public Shared Function NormalizePath(path As String, getFullPath As Boolean, caseSensitive As Boolean) As String
      Dim pathResult As String = path.Replace("/"c, System.IO.Path.DirectorySeparatorChar)
      If getFullPath Then
        pathResult = System.IO.Path.GetFullPath(pathResult)
      End If
      pathResult = pathResult.Trim()
      If pathResult.Chars(pathResult.Length - 1) = System.IO.Path.DirectorySeparatorChar Then
        pathResult = pathResult.Remove(pathResult.Length - 1, 1)
      End If
      Dim twice As String = New String(System.IO.Path.DirectorySeparatorChar, 2)
      Dim once As String = New String(System.IO.Path.DirectorySeparatorChar, 1)
      ' Replace works in one pass. Three separators in a row become two, so the loop repeats until
      ' no pair is left.
      While pathResult.Contains(twice)
        pathResult = pathResult.Replace(twice, once)
      End While
      If Not caseSensitive Then
        pathResult = pathResult.ToUpperInvariant()
      End If
      Return pathResult
    End Function

  End Class

End Namespace
