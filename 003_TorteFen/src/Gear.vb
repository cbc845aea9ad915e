' Reads the command line for a font size, a text mode and a country code, sets the thread culture
' and resource manager, and then shows the dlgGear dialog. The font size and text mode go into the
' layout XML file when it exists, and otherwise straight onto the form. After the dialog closes,
' its S_Error can ask for that file to be deleted. XmlLayoutSave and XmlParameterSave both find or
' create a fixed path of nested elements and set attributes through XmlDocNodeAttr. They write the
' file only when an element or attribute was added or changed.
Imports LorvotroLibBase
Imports System.IO
Imports System.Threading
Imports LorvotroGearWinDll
Imports PepsApiCSharp

Public Class Gear
    Public Shared Sub Main()
        Try
            ' Command() gives the raw argument text, and the parser lowercases every key, which is
            ' why each lookup below lowercases its literal key too.
            Dim commandlineParameter As Dictionary(Of String, String) = GetCommandLineArgs(Command())
            ' Values that hold when the matching switch is absent or rejected.
            Dim S_Country As String = "049"
            Dim FontSize As Int32 = 8
            Dim GearTextMode As Int32 = 1 'Default GearTextMode ShortText
            Dim xmlParameter As String = clsGlobal.AllUserParameterFile() 'Default all User MusterParameter
            Dim xmlLayout As String = clsGlobal.UserSettingsFile() 'ProgramDaten.Programm\UserSettings.xml
            Dim xmlGeometry As String = String.Empty
            Dim s_Error As String = String.Empty

            If commandlineParameter.ContainsKey("FontSize".ToLower()) Then
                Dim result As Integer = 0
                If Int32.TryParse(commandlineParameter("FontSize".ToLower()), result) Then
                    ' Only positive numbers are accepted; a zero, a negative or a non-numeric
                    ' value keeps the default of 8.
                    If 0 < result Then
                        FontSize = result
                    End If
                End If
            End If
            If commandlineParameter.ContainsKey("GearTextMode".ToLower()) Then
                Dim result As Integer = 0
                If Int32.TryParse(commandlineParameter("GearTextMode".ToLower()), result) Then
                    ' Only 0 or 1 is accepted; any other value keeps the default of 1.
                    If 0 <= result And result <= 1 Then
                        GearTextMode = result
                    End If
                End If
            End If
            If commandlineParameter.ContainsKey("Country".ToLower()) Then
                S_Country = commandlineParameter("Country".ToLower())
            End If
            ' Localizing before the dialog is constructed means the form's constructor already
            ' sees the new culture and clsGlobal.Rm.
            DllLocalize(S_Country)
            Dim frmGear As dlgGear ' Your form
            frmGear = New dlgGear()
            ' With an existing layout file the values are written into it, and the form fields are
            ' set only when that write throws. Without the file, the form fields are set directly.
            If File.Exists(xmlLayout) Then
                Try
                    XmlLayoutSave(xmlLayout, FontSize.ToString(), GearTextMode.ToString())
                Catch ex As Exception
                    frmGear._FontSize = FontSize
                    frmGear._GearTextMode = GearTextMode
                End Try
            Else
                frmGear._FontSize = FontSize
                frmGear._GearTextMode = GearTextMode
            End If
            frmGear.xmlParameter = xmlParameter
            frmGear.xmlLayout = xmlLayout
            frmGear.xmlGeometry = xmlGeometry
            frmGear.S_Error = s_Error
            ' ShowDialog blocks until the form closes, and only then are its result fields read
            ' back.
            frmGear.ShowDialog()
            Dim retVal As Boolean = frmGear.B_RetVal
            s_Error = frmGear.S_Error
            frmGear.Dispose()
            frmGear = Nothing
            ' The dialog signals through S_Error that the layout file should be removed, so the
            ' next start takes the command-line branch again.
            If s_Error = "LayoutDelete" Then
                If File.Exists(xmlLayout) Then File.Delete(xmlLayout)
            End If
        Catch ex As Exception
            ' Any exception from parsing, localizing, saving or the dialog ends here as a
            ' system-modal critical message box.
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a language name for the country code, passing "en-US" to the lookup as its default.
    ''' </summary>
    Public Shared Sub DllLocalize(ByVal S_Country As String)
        Dim baseName As String
        Dim ci As System.Globalization.CultureInfo

        ' Set-up the string handling resources
        baseName = LorvotroLibResourceManager.GetLanguageFromCountry(S_Country, "en-US")

        ' The culture is changed on a clone, and that clone is what the threads use.
        ci = CType(New System.Globalization.CultureInfo(baseName).Clone, System.Globalization.CultureInfo)
        ' The separators are forced whatever the language, so 1234.5 formats as "1,234.5" under
        ' every culture.
        ci.NumberFormat.NumberDecimalSeparator = "."
        ci.NumberFormat.NumberGroupSeparator = ","
        Thread.CurrentThread.CurrentCulture = ci
        Thread.CurrentThread.CurrentUICulture = ci

        ' The resource manager is built after both cultures are set on the thread.
        clsGlobal.Rm = New LorvotroLibResourceManager(clsGlobal.GetResourceBaseName(), clsGlobal.ResDir(), False)

    End Sub

    ''' <summary>
    ''' Splits the text into lowercase-key/value pairs with a three-state scanner. A slash ends the
    ''' pending pair, a space switches from key to value, and quotes keep slashes inside a value.
    ''' Example: `/FontSize 10 /Country "049"` gives fontsize → "10" and country → "049". A switch
    ''' with no value, such as "/Flag", gives flag → "". Text before the first slash is stored under
    ''' the key "". A repeated key makes Dictionary.Add throw.
    ''' </summary>
    Private Shared Function GetCommandLineArgs(ByVal S_Command As String) As Dictionary(Of String, String)
        Dim dict = New Dictionary(Of String, String)
        Dim rc As Char
        Dim SlashChar As Char
        Dim QuotChar As Char
        Dim SpaceChar As Char
        Dim S_Key As String
        Dim S_Value As String
        Dim i32_State As Int32
        '0 = Start, 1 = AfterSpace, 2 = AfterQuote

        i32_State = 1
        S_Key = String.Empty
        S_Value = String.Empty
        SlashChar = "/"c
        SpaceChar = " "c
        QuotChar = """"c
        For Each rc In S_Command
            If i32_State = 1 Then
                ' In state 1 a slash ends the current pair even in the middle of an unquoted
                ' value, so a value that contains a slash must be quoted.
                If rc = SlashChar Then
                    S_Key = S_Key.Trim().ToLower()
                    S_Value = S_Value.Trim()
                    ' Only quote characters at the ends are stripped, after the surrounding spaces
                    ' are gone.
                    S_Value = S_Value.Trim(New Char() {ControlChars.Quote})
                    ' Pairs whose key and value are both empty are dropped, as with the empty pair
                    ' before a leading slash.
                    If S_Key.Length > 0 Or S_Value.Length > 0 Then
                        dict.Add(S_Key, S_Value)
                    End If
                    i32_State = 0
                    S_Key = String.Empty
                    S_Value = String.Empty
                Else
                    If rc = QuotChar Then
                        i32_State = 2
                        S_Value &= rc
                    Else
                        S_Value &= rc
                    End If
                End If
            ElseIf i32_State = 2 Then
                If rc = QuotChar Then
                    i32_State = 1
                    S_Value &= rc
                Else
                    S_Value &= rc
                End If
            Else
                If rc = SlashChar Then
                    S_Key = S_Key.Trim().ToLower()
                    S_Value = S_Value.Trim()
                    S_Value = S_Value.Trim(New Char() {ControlChars.Quote})
                    If S_Key.Length > 0 Or S_Value.Length > 0 Then
                        dict.Add(S_Key, S_Value)
                    End If
                    i32_State = 0
                    S_Key = String.Empty
                    S_Value = String.Empty
                Else
                    If rc = SpaceChar Then
                        i32_State = 1
                        ' The separating space is kept in the value and removed later by Trim.
                        S_Value &= rc
                    Else
                        If rc = QuotChar Then
                            i32_State = 2
                            S_Value &= rc
                        Else
                            ' In state 0 every other character builds the key.
                            S_Key &= rc
                        End If
                    End If
                End If
            End If
        Next
        ' Flushes the last pair, which no later slash would close.
        S_Key = S_Key.Trim().ToLower()
        S_Value = S_Value.Trim()
        S_Value = S_Value.Trim(New Char() {ControlChars.Quote})
        If S_Key.Length > 0 Or S_Value.Length > 0 Then
            dict.Add(S_Key, S_Value)
        End If
        Return dict
    End Function

    ''' <summary>
    ''' Ensures the path Layout/Font@Size and Layout/UctrlGear/Gear@TextMode exists. Load errors,
    ''' and a root element with another name, propagate because a document cannot take a second
    ''' root.
    ''' </summary>
    Public Shared Sub XmlLayoutSave(ByVal xmlLayout As String, ByVal strAttrSize As String, ByVal strAttrTextMode As String)
        Try
            ' An empty path returns without touching anything.
            If xmlLayout.Length = 0 Then Return
            Dim doSave As Boolean = False
            Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
            xmlDoc.PreserveWhitespace = False
            If File.Exists(xmlLayout) Then
                xmlDoc.Load(xmlLayout)
            End If
            Dim xmldocNodeLayout As Xml.XmlNode
            xmldocNodeLayout = xmlDoc.SelectSingleNode("Layout")
            If xmldocNodeLayout Is Nothing Then
                doSave = True
                xmldocNodeLayout = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Layout", Nothing)
                xmldocNodeLayout = xmlDoc.AppendChild(xmldocNodeLayout)
            End If

            Dim xmldocNodeFont As Xml.XmlNode
            xmldocNodeFont = xmldocNodeLayout.SelectSingleNode("Font")
            ' No doSave is set here because a new Font element has no Size attribute yet, so
            ' XmlDocNodeAttr reports the change.
            If xmldocNodeFont Is Nothing Then
                xmldocNodeFont = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Font", Nothing)
                xmldocNodeFont = xmldocNodeLayout.AppendChild(xmldocNodeFont)
            End If
            If XmlDocNodeAttr(xmlDoc, xmldocNodeFont, "Size", strAttrSize) Then doSave = True

            Dim xmldocNodeGear As Xml.XmlNode
            xmldocNodeGear = xmldocNodeLayout.SelectSingleNode("UctrlGear")
            If xmldocNodeGear Is Nothing Then
                doSave = True
                xmldocNodeGear = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "UctrlGear", Nothing)
                xmldocNodeGear = xmldocNodeLayout.AppendChild(xmldocNodeGear)
            End If

            Dim xmldocNodeUctrlGear As Xml.XmlNode
            xmldocNodeUctrlGear = xmldocNodeGear.SelectSingleNode("Gear")
            If xmldocNodeUctrlGear Is Nothing Then
                doSave = True
                xmldocNodeUctrlGear = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "Gear", Nothing)
                xmldocNodeUctrlGear = xmldocNodeGear.AppendChild(xmldocNodeUctrlGear)
            End If
            If XmlDocNodeAttr(xmlDoc, xmldocNodeUctrlGear, "TextMode", strAttrTextMode) Then doSave = True

            ' An unchanged file is not rewritten.
            If doSave Then xmlDoc.Save(xmlLayout)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when it creates the attribute or replaces a different value. For example,
    ''' Size="8" given "8" returns False and is left as is, while given "10" it returns True and
    ''' becomes "10". The string comparison is exact, so "08" counts as a change.
    ''' </summary>
    Private Shared Function XmlDocNodeAttr(ByRef xmlDoc As System.Xml.XmlDocument, ByRef xmlNode As Xml.XmlNode, ByVal xmlAttrName As String, ByVal xmlAttrValue As String) As Boolean

        Dim changed As Boolean = False
        Dim xmlAttribute As Xml.XmlAttribute
        xmlAttribute = DirectCast(xmlNode.Attributes.GetNamedItem(xmlAttrName), Xml.XmlAttribute)
        If xmlAttribute Is Nothing Then
            changed = True
            xmlAttribute = xmlDoc.CreateAttribute(xmlAttrName)
            xmlAttribute.Value = xmlAttrValue
            xmlNode.Attributes.SetNamedItem(xmlAttribute)
        ElseIf xmlAttribute.Value <> xmlAttrValue Then
            changed = True
            xmlAttribute.Value = xmlAttrValue
        End If

        Return changed

    End Function


    ''' <summary>
    ''' Stores the clsGear standard and geometry values as attributes of gear/parameter/base and
    ''' gear/parameter/geometry, each read as a string through ValGetStdStr.
    ''' </summary>
    Friend Shared Sub XmlParameterSave(ByVal xmlParameter As String, ByRef p_Gear As clsGear)
        Try
            If xmlParameter.Length = 0 Then Return
            Dim doSave As Boolean = False
            Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
            xmlDoc.PreserveWhitespace = False
            If File.Exists(xmlParameter) Then
                Try
                    xmlDoc.Load(xmlParameter)
                Catch ex As Exception
                    ' Unlike the layout save, an unreadable file is emptied here. The missing gear
                    ' root then sets doSave, so a fresh tree overwrites the file.
                    xmlDoc.RemoveAll()
                End Try
            End If

            Dim xmldocNodePar As Xml.XmlNode
            ' The root element name is lowercase "gear" and must match exactly.
            xmldocNodePar = xmlDoc.SelectSingleNode("gear")
            If xmldocNodePar Is Nothing Then
                doSave = True
                xmldocNodePar = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "gear", Nothing)
                xmldocNodePar = xmlDoc.AppendChild(xmldocNodePar)
            End If

            Dim xmldocNodeLastParameter As Xml.XmlNode
            xmldocNodeLastParameter = xmldocNodePar.SelectSingleNode("parameter")
            If xmldocNodeLastParameter Is Nothing Then
                doSave = True
                xmldocNodeLastParameter = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "parameter", Nothing)
                xmldocNodeLastParameter = xmldocNodePar.AppendChild(xmldocNodeLastParameter)
            End If
            Dim xmldocNodeLastStandard As Xml.XmlNode
            xmldocNodeLastStandard = xmldocNodeLastParameter.SelectSingleNode("base")
            If xmldocNodeLastStandard Is Nothing Then
                doSave = True
                xmldocNodeLastStandard = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "base", Nothing)
                xmldocNodeLastStandard = xmldocNodeLastParameter.AppendChild(xmldocNodeLastStandard)
            End If
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastStandard, "gstd", p_Gear.ValGetStdStr("gstd")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastStandard, "nrtol", p_Gear.ValGetStdStr("nrtol")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastStandard, "y", p_Gear.ValGetStdStr("y")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastStandard, "c", p_Gear.ValGetStdStr("c")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastStandard, "k", p_Gear.ValGetStdStr("k")) Then doSave = True
            Dim xmldocNodeLastGeometry As Xml.XmlNode
            xmldocNodeLastGeometry = xmldocNodeLastParameter.SelectSingleNode("geometry")
            If xmldocNodeLastGeometry Is Nothing Then
                doSave = True
                xmldocNodeLastGeometry = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "geometry", Nothing)
                xmldocNodeLastGeometry = xmldocNodeLastParameter.AppendChild(xmldocNodeLastGeometry)
            End If
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastGeometry, "evgeo", p_Gear.ValGetStdStr("evgeo")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastGeometry, "evtol", p_Gear.ValGetStdStr("evtol")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastGeometry, "figurename", p_Gear.ValGetStdStr("figurename")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastGeometry, "xcentre", p_Gear.ValGetStdStr("xcentre")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastGeometry, "ycentre", p_Gear.ValGetStdStr("ycentre")) Then doSave = True
            If XmlDocNodeAttr(xmlDoc, xmldocNodeLastGeometry, "angle", p_Gear.ValGetStdStr("angle")) Then doSave = True
            ' Saving happens once, after every attribute has been compared, and only if something
            ' differed.
            If doSave Then xmlDoc.Save(xmlParameter)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
