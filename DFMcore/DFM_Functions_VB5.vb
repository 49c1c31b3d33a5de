' Wraps Microsoft.VisualBasic string and date helpers and a VB6 compatibility image converter as
' instance methods, taking enum options as Integer and casting them to the library enums before
' forwarding each call.
Imports Xceed.Zip
Imports Xceed.FileSystem
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Public Class DFM_Functions_VB5

    ''' <summary>
    ''' NamedFormat 0 casts to DateFormat.GeneralDate.
    ''' </summary>
    Function FormatDateTime(ByVal Expression As Date, Optional ByVal NamedFormat As Integer = 0) As String
        FormatDateTime = Strings.FormatDateTime(Expression, CType(NamedFormat, DateFormat))
    End Function

    ''' <summary>
    ''' -1 digits and TriState.UseDefault keep the regional defaults.
    ''' </summary>
    Function FormatNumber(ByVal Expression As Object, Optional ByVal NumDigitsAfterDecimal As Integer = -1, _
                                    Optional ByVal IncludeLeadingDigits As Integer = TriState.UseDefault, Optional ByVal UseParensForNegativeNumbers As Integer = TriState.UseDefault, _
                                    Optional ByVal GroupDigits As Integer = TriState.UseDefault) As String
        FormatNumber = Strings.FormatNumber(Expression, NumDigitsAfterDecimal, CType(IncludeLeadingDigits, TriState), CType(UseParensForNegativeNumbers, TriState), CType(GroupDigits, TriState))
    End Function

    Function ImageToIPicture(ByVal oImage As System.Drawing.Image) As Object
        ImageToIPicture = VB6.ImageToIPicture(oImage)
    End Function

    Function Join(ByVal SourceArray() As String, Optional ByVal Delimiter As String = "") As String
        Join = Strings.Join(SourceArray, Delimiter)
    End Function

    ''' <summary>
    ''' Limit -1 returns every substring, an empty Delimiter yields one element holding the whole
    ''' string, and Compare defaults to binary matching.
    ''' </summary>
    Function Split(ByVal Expression As String, Optional ByVal Delimiter As String = "", Optional ByVal Limit As Integer = -1, Optional ByVal Compare As Integer = CompareMethod.Binary) As String()
        Split = Strings.Split(Expression, Delimiter, Limit, CType(Compare, Microsoft.VisualBasic.CompareMethod))
    End Function

    ''' <summary>
    ''' Start -1 searches from the end of StringCheck; the result is a 1-based position, or 0 when
    ''' there is no match.
    ''' </summary>
    Function InStrRev(ByVal StringCheck As String, ByVal StringMatch As String, Optional ByVal Start As Integer = -1, Optional ByVal Compare As Integer = CompareMethod.Binary) As Integer
        InStrRev = Strings.InStrRev(StringCheck, StringMatch, Start, CType(Compare, Microsoft.VisualBasic.CompareMethod))
    End Function

    ''' <summary>
    ''' Count -1 replaces every match from Start on; Strings.Replace returns only the part of
    ''' Expression from Start onward.
    ''' </summary>
    Function Replace(ByVal Expression As String, ByVal Find As String, ByVal Replacement As String, Optional ByVal Start As Integer = 1, Optional ByVal Count As Integer = -1, Optional ByVal Compare As Integer = CompareMethod.Binary) As String
        Replace = Strings.Replace(Expression, Find, Replacement, Start, Count, CType(Compare, Microsoft.VisualBasic.CompareMethod))
    End Function

    ''' <summary>
    ''' Gives the same result as StrReverse below, since both forward to Strings.StrReverse.
    ''' </summary>
    Function Reverse(ByVal Expression As String) As String
        Reverse = Strings.StrReverse(Expression)
    End Function

    Function StrReverse(ByVal Expression As String) As String
        StrReverse = Strings.StrReverse(Expression)
    End Function

End Class
