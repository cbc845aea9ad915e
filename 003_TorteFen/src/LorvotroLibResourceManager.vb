Imports System.Globalization
Imports System.IO
Imports System.Resources

''' <summary>
''' Texts and pictures of the program, read from the resource files in the Resources folder:
''' baseName.culture.resx, then the parent culture's file, then the neutral baseName.resx.
''' </summary>
Public Class LorvotroLibResourceManager

    Private ReadOnly m_Res As Dictionary(Of String, Object)

    ''' <summary>
    ''' Phone country code of the host ("049", "49" or "+49") to a culture name; the fallback when
    ''' the code is unknown.
    ''' </summary>
    Public Shared Function GetLanguageFromCountry(ByVal country As String, ByVal fallback As String) As String
        Select Case If(country, "").Trim().TrimStart("+"c, "0"c)
            Case "1" : Return "en-US"
            Case "7" : Return "ru-RU"
            Case "31" : Return "nl-NL"
            Case "33" : Return "fr-FR"
            Case "34" : Return "es-ES"
            Case "36" : Return "hu-HU"
            Case "39" : Return "it-IT"
            Case "41" : Return "de-CH"
            Case "43" : Return "de-AT"
            Case "44" : Return "en-GB"
            Case "46" : Return "sv-SE"
            Case "48" : Return "pl-PL"
            Case "49" : Return "de-DE"
            Case "55" : Return "pt-BR"
            Case "81" : Return "ja-JP"
            Case "82" : Return "ko-KR"
            Case "84" : Return "vi-VN"
            Case "86" : Return "zh-CN"
            Case "90" : Return "tr-TR"
            Case "420" : Return "cs-CZ"
            Case Else : Return fallback
        End Select
    End Function

    ''' <summary>Reads the files for the current UI culture; ignoreCase makes keys case-insensitive.</summary>
    Public Sub New(ByVal baseName As String, ByVal resDir As String, ByVal ignoreCase As Boolean)
        m_Res = New Dictionary(Of String, Object)(If(ignoreCase, StringComparer.OrdinalIgnoreCase, StringComparer.Ordinal))
        Dim ci As CultureInfo = CultureInfo.CurrentUICulture
        Do
            Dim sFile As String = Path.Combine(resDir, baseName & If(ci.Name.Length = 0, "", "." & ci.Name) & ".resx")
            If File.Exists(sFile) Then
                ' The more specific culture was read first and wins.
                Using oReader As New ResXResourceReader(sFile) With {.BasePath = resDir}
                    For Each oEntry As DictionaryEntry In oReader
                        If Not m_Res.ContainsKey(CStr(oEntry.Key)) Then m_Res.Add(CStr(oEntry.Key), oEntry.Value)
                    Next
                End Using
            End If
            If ci.Name.Length = 0 Then Exit Do
            ci = ci.Parent
        Loop
    End Sub

    Public Function GetString(ByVal key As String, ByVal defaultValue As String) As String
        Dim oValue As Object = Nothing
        If m_Res.TryGetValue(key, oValue) AndAlso TypeOf oValue Is String Then Return CStr(oValue)
        Return defaultValue
    End Function

    Public Function GetString(ByVal key As String, ByVal defaultValue As String, ByVal args() As Object) As String
        Return String.Format(GetString(key, defaultValue), args)
    End Function

    ''' <summary>Nothing when the key is absent.</summary>
    Public Function GetImage(ByVal key As String) As Image
        Dim oValue As Object = Nothing
        If m_Res.TryGetValue(key, oValue) Then Return TryCast(oValue, Image)
        Return Nothing
    End Function

    ''' <summary>Nothing when the key is absent.</summary>
    Public Function GetIcon(ByVal key As String) As Icon
        Dim oValue As Object = Nothing
        If m_Res.TryGetValue(key, oValue) Then Return TryCast(oValue, Icon)
        Return Nothing
    End Function

End Class
