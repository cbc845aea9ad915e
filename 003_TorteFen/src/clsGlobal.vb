' Resolves locations tied to the running assembly: its own file and folder, a shared-documents
' folder read from the registry, and an application folder beneath that. The application folder
' holds the layout and parameter XML files and a sample folder, with a per-user subfolder holding
' the per-user copies. ComDocsAppDir derives the application folder name from the install path,
' and every settings-file, user-folder and sample-folder helper builds on it. Two helpers also
' find processes by a name pattern and read a process's executable path, with a WMI fallback.
Imports System
Imports System.IO
Imports Microsoft.Win32
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Text
Imports System.Xml

Public Class clsGlobal
   
    Public Shared xmlEncoding As UTF8Encoding = New UTF8Encoding()
    Public Shared StA As LorvotroLibSettings
    Public Shared StU As LorvotroLibSettings
    Public Shared Rm As LorvotroLibResourceManager
    Public Shared AwhWnd As IntPtr = System.IntPtr.Zero
    
    Public Shared Function AsmName() As String
        ' CodeBase is a file URI, so LocalPath converts it to an ordinary path before the
        ' extension is dropped.
        Return System.IO.Path.GetFileNameWithoutExtension(New Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath)
    End Function

    Public Shared Function AsmFile() As String
        Return New Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath
    End Function

    Public Shared Function AppDir() As String
        Return System.IO.Path.GetDirectoryName(AsmFile())
    End Function

    Public Shared Function ComDocsDir() As String
        ' Reads the shared documents path from the Explorer shell-folder list under HKLM.
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            Return CType(key.GetValue("Common Documents"), String)
        End Using
    End Function

    Public Shared Function ComDocsAppDir() As String

        Dim s_AppDir As String = AppDir()
        Dim s_Found As String = s_AppDir

        Dim i As Integer = -1
        ' Strips a build-output suffix so a development build maps to its project folder, e.g.
        ' C:\src\Tool\bin\Debug sets i at "\bin\debug", giving C:\src\Tool and folder name "Tool".
        ' The first suffix found wins.
        If s_Found.LastIndexOf("\bin\", StringComparison.CurrentCultureIgnoreCase) > -1 Then
            If i = -1 Then i = s_Found.LastIndexOf("\bin\debug", StringComparison.CurrentCultureIgnoreCase)
            If i = -1 Then i = s_Found.LastIndexOf("\bin\x86\debug", StringComparison.CurrentCultureIgnoreCase)
            If i = -1 Then i = s_Found.LastIndexOf("\bin\x64\debug", StringComparison.CurrentCultureIgnoreCase)
            If i = -1 Then i = s_Found.LastIndexOf("\bin\release", StringComparison.CurrentCultureIgnoreCase)
            If i = -1 Then i = s_Found.LastIndexOf("\bin\x86\release", StringComparison.CurrentCultureIgnoreCase)
            If i = -1 Then i = s_Found.LastIndexOf("\bin\x64\release", StringComparison.CurrentCultureIgnoreCase)
        End If

        ' An "\addins\" segment applies only when no bin suffix matched or it lies after the bin
        ' match. Its tail is appended to the folder name, e.g. C:\Prog\Tool\Addins\Plot gives
        ' "Tool\Addins\Plot".
        Dim j As Integer = s_AppDir.LastIndexOf("\addins\", StringComparison.CurrentCultureIgnoreCase)
        Dim appPostFix As String = String.Empty
        If j > -1 And (i = -1 Or i < j) Then
            s_Found = s_AppDir.Substring(0, j)
            appPostFix = s_AppDir.Substring(j)
        End If

        Dim appFolder As String = String.Empty

       If i > -1 Then
          s_Found = s_AppDir.Substring(0, i)
          appFolder = System.IO.Path.GetFileName(s_Found)
          Dim r2() As String = s_Found.Split(New Char() {"\"c})

          ' Walks up from the parent segment while each one contains the current name, adopting
          ' it. For C:\src\ToolSuite\Tool, "ToolSuite" contains "Tool" and is adopted, then "src"
          ' stops the loop. The match is case-sensitive.
          For k As Integer = r2.Length - 2 To 0 Step -1
             If r2(k).IndexOf(appFolder) > -1 Then
                appFolder = r2(k)
             Else
                Exit For
             End If
          Next k

       Else
          appFolder = System.IO.Path.GetFileName(s_Found)
       End If

       If (j > -1) Then
          appFolder = appFolder + appPostFix
       End If

       Return System.IO.Path.Combine(ComDocsDir, appFolder)

    End Function

    Public Shared Function ComDocsAppUserDir() As String
        ' The per-user folder is created on first request, so callers of the user-file helpers can
        ' write without checking.
        Dim retval As String = System.IO.Path.Combine(ComDocsAppDir, "User\" + Environment.UserName)
        If Not System.IO.Directory.Exists(retval) Then System.IO.Directory.CreateDirectory(retval)
        Return retval
    End Function

    Public Shared Function AllUserSettingsFile() As String
        Dim s_AsmName As String = AsmName()
        ' All-user and per-user files share the same "<assembly>_Layout.xml" and
        ' "<assembly>_Parameter.xml" names and differ only by folder.
        Return System.IO.Path.Combine(ComDocsAppDir(), s_AsmName + "_Layout.xml")
    End Function

    Public Shared Function AllUserParameterFile() As String
        Dim s_AsmName As String = AsmName()
        Return System.IO.Path.Combine(ComDocsAppDir(), s_AsmName + "_Parameter.xml")
    End Function

    Public Shared Function UserSettingsFile() As String
        Dim s_AsmName As String = AsmName()
        Return System.IO.Path.Combine(ComDocsAppUserDir(), s_AsmName + "_Layout.xml")
    End Function

    Public Shared Function UserParameterFile() As String
        Dim s_AsmName As String = AsmName()
        Return System.IO.Path.Combine(ComDocsAppUserDir(), s_AsmName + "_Parameter.xml")
    End Function

    Public Shared Function SampleDir() As String
        Dim retval As String = System.IO.Path.Combine(ComDocsAppDir(), "Sample")
        If Not System.IO.Directory.Exists(retval) Then System.IO.Directory.CreateDirectory(retval)
        Return retval
    End Function

    Public Shared Function GetProcessesByNameLike(ByVal processName As String) As Process()
        Dim rvprocess As New List(Of Process)
        For Each p As Process In Process.GetProcesses()
            ' The process name is lowercased before the VB Like match, so the pattern should be
            ' written in lowercase to match.
            If p.ProcessName.ToLower Like processName Then rvprocess.Add(p)
        Next
        Return rvprocess.ToArray
    End Function

    Public Shared Function ResDir() As String
        Return System.IO.Path.Combine(AppDir(), "Resources")
    End Function

    Public Shared Function GetResourceBaseName() As String
        Return AsmName() & ".Resources"
    End Function

    Public Shared Function GetImageDir() As String
        Dim retval As String = System.IO.Path.Combine(AppDir(), "Image")
        Return retval
    End Function


    Public Shared Function ProcessExecutablePath(ByVal p As Process) As String
        ' MainModule throws for processes whose modules cannot be read. The fallback asks WMI for
        ' every process and matches on the id, skipping rows without an ExecutablePath.
        Try
            Return p.MainModule.FileName
        Catch
            Dim qry As String = "SELECT ExecutablePath, ProcessID FROM Win32_Process"
            Dim search As ManagementObjectSearcher = New ManagementObjectSearcher(qry)
            Dim processId As Object
            Dim processPath As Object
            For Each item As ManagementObject In search.Get()
                processId = item("ProcessID")
                processPath = item("ExecutablePath")

                If Not (processPath Is Nothing) Then
                    If processId.ToString = p.Id.ToString Then
                        Return processPath.ToString
                    End If
                End If
            Next
        End Try
        ' An empty string means neither route found a path.
        Return ""
    End Function


End Class
