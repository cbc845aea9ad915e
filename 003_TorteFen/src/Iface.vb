' Opens one shared modal dialog on demand and tears it down when it closes. Open builds the dialog
' only when none exists, gives it the parameter, layout and geometry file paths and the default
' font size and text mode, then shows it modally over the window handle from PepsGetWnd(2). The
' Closed handler disposes the dialog and clears the shared field, and deletes the layout file when
' the dialog reports "LayoutDelete". Close asks an open dialog to close, which raises that
' handler. Open and Close return 1 on success and 0 after showing the exception message.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Diagnostics.Process

Imports PepsApiCSharp
Imports System.Windows.Forms

Public Class Iface

    ''' <summary>
    ''' Nothing means no dialog is open; WithEvents lets the Closed handler below attach to
    ''' whichever instance is stored here.
    ''' </summary>
    Private Shared WithEvents _dlg As dlgGear = Nothing

    Private Shared Sub _dlg_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles _dlg.Closed
        Try
            Dim strDefaultParameterFile As String = clsGlobal.AllUserParameterFile()

            Dim strLayoutFile As String = clsGlobal.UserSettingsFile()
            Dim f As Boolean = _dlg.B_RetVal
            Dim strError As String = _dlg.S_Error
            ' The error text is read before Dispose, and the field is cleared afterwards so the
            ' next Open builds a new dialog.
            _dlg.Dispose()
            _dlg = Nothing
            ' Deleting the per-user layout file means the next Open finds no file and puts the
            ' defaults straight onto the dialog.
            If strError = "LayoutDelete" Then
                If File.Exists(strLayoutFile) Then
                    File.Delete(strLayoutFile)
                End If
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

''' <summary>
''' PEPS-API SUB-EDITOR geöffnet  'PEPSEV.DLL'
''' </summary>
''' <param name="str">String</param>
''' <returns>Integer</returns>
    Public Shared Function Open(ByVal str As String) As Integer
        Try

            ' A second Open while a dialog exists does nothing but still returns 1.
            If _dlg Is Nothing Then

                ' Get Global String-Parameters
                Dim strCountry As String = PepsApiCSharp.Macro.GetGlobalString("$_country")

                Dim nFontSize As Integer = 8
                Dim nGearTextMode As Integer = 1 ' Basic-Settings

                Dim strDefaultParameterFile As String = clsGlobal.AllUserParameterFile()

                Dim strLayoutFile As String = clsGlobal.UserSettingsFile()

                Dim sGeometryFile As String = String.Empty
                Dim sError As String = String.Empty

                Gear.DllLocalize(strCountry)

                _dlg = New dlgGear
                ' With a layout file present, the defaults are passed as strings to
                ' Gear.XmlLayoutSave and go onto the dialog only if that call throws; with no file
                ' they go onto the dialog directly.
                If File.Exists(strLayoutFile) Then
                    Try
                        Gear.XmlLayoutSave(strLayoutFile, nFontSize.ToString(), nGearTextMode.ToString())
                    Catch ex As System.Exception
                        _dlg._FontSize = nFontSize
                        _dlg._GearTextMode = nGearTextMode
                    End Try
                Else
                    _dlg._FontSize = nFontSize
                    _dlg._GearTextMode = nGearTextMode
                End If
                _dlg.xmlParameter = strDefaultParameterFile
                _dlg.xmlLayout = strLayoutFile
                _dlg.xmlGeometry = sGeometryFile
                _dlg.S_Error = sError

                ''' //Set the parent as the main
                ''' //window of the application by calling a Windows API

                Dim param As Integer = PepsApiCSharp.General.PepsGetWnd(2)

                ' ShowDialog blocks until the dialog closes.
                _dlg.ShowDialog(New WindowWrapper(param))


            End If
            Return 1
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' PEPS-API SUB-EDITOR geöffnet  'PEPSEV.DLL'
    ''' </summary>
    ''' <param name="str">String</param>
    ''' <returns>Integer</returns>        
    Public Shared Function Close(ByVal str As String) As Integer
        Try
            If Not _dlg Is Nothing Then
                _dlg.Close()
            End If
            Return 1
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Return 0
        End Try
    End Function

End Class
