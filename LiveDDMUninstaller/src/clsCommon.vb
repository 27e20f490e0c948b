Option Strict Off
Option Explicit On 
Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Win32

''' <summary>
''' Shared helpers. Both functions turn any failure into an ArgumentException that carries only the
''' original message, so callers do not get the original exception type.
''' </summary>
Module clsCommon
    '-------------------------------------------------------------------------
    'get paramter values from the file commonfiles\install.ini
    '-------------------------------------------------------------------------
    Public Function GetRegisterValue(ByVal strKey As String) As String
        Dim reader As System.IO.StreamReader
        Try
            ' The file is found from the executable's folder, not the working directory, so the
            ' uninstaller must run from the folder that holds commonfiles.
            reader = New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath.Trim & "\commonfiles\" & "install.ini")
            While reader.Peek <> -1
                Dim strLine As String = Trim(reader.ReadLine)
                ' Only the first seven characters of each trimmed line are compared, so a key of
                ' any other length does not match a longer line. The value is the rest of the
                ' line, trimmed. For the key "SERVER=", the line "SERVER= PC01" gives "PC01". If
                ' no line matches, the function returns Nothing.
                If Mid(strLine, 1, 7) = Trim(strKey) Then
                    GetRegisterValue = Trim(Mid(strLine, 8))
                    ' Returning here still runs the Finally block, so the reader is closed.
                    Return GetRegisterValue
                End If
            End While
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        Finally
            ' reader stays Nothing when the file cannot be opened, so it is checked before Close.
            If Not reader Is Nothing Then
                reader.Close()
            End If
        End Try
    End Function

    '--------------------------------------------------------------------------------
    ' GetFolderPath is a common function, can be used used for any project
    ' Assume c:\ may not the same with the program files directory
    ' Envrionment.Systemdirectory returns windows system32 path: c:\winnt\system32 or c:\winnt\syswow64
    ' The function Get the path follow  following  Reaistor  table
    '--------------------------------------------------------------------------------
    Public Function GetFolderPath(ByVal path As String) As String
        ' Maps a folder key to an absolute path that ends in "\". The path is rooted at the drive
        ' that holds the system directory, and an unknown key gives "". The Documents and Settings
        ' and Program Files paths are fixed text rather than shell folder lookups, so they only
        ' match that layout on that drive.
        Dim intPos As Integer
        Dim intNext As Integer
        Dim sSystemDrive As Object = "c:\"
        Dim strSystemFolder As String
        Dim strDirectory As String = ""

        '-----------------------------Get Installed driver like "c:\"--------------------------
        '-----------------------------Get Windows system32 path on the Server ------------------------------
        strSystemFolder = ""
        '-------get the driver of the directory of system32 like: c:\
        Try

            ' intPos is the 1-based position of the first "\", so sSystemDrive keeps the drive and
            ' its backslash. For "C:\Windows\System32", intPos is 3 and sSystemDrive is "C:\".
            intPos = InStr(Environment.SystemDirectory, "\")
            sSystemDrive = Mid(Environment.SystemDirectory.Trim(), 1, intPos)
            If sSystemDrive = "" Then sSystemDrive = Environment.GetEnvironmentVariable("SystemDrive") & "\"

            ' Collects the characters after the drive up to the next "\". This is the Windows
            ' folder name, "Windows" in the same example.
            For intNext = intPos + 1 To Environment.SystemDirectory.Length
                If Mid(Environment.SystemDirectory.Trim(), intNext, 1) = "\" Then Exit For
                strSystemFolder = strSystemFolder & Mid(Environment.SystemDirectory.Trim(), intNext, 1)
            Next
            ' Keys are compared in upper case, so callers may pass any casing. The Directory
            ' attribute of the uninstall XML is passed in here.
            Select Case path.ToUpper
                Case "DOCTANDSET"
                    strDirectory = "Documents and Settings"
                'All Users
                Case "ALLUSERS"
                    strDirectory = "Documents and Settings\All Users"
                Case "APLICATION DATA"
                    'Application Data
                    strDirectory = "Documents and Settings\All Users\Application Data"
                Case "THEDOCTORCOMPANY"
                    'Documents and Settings\All Users\Application Data\Contoso Dental
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental"
                Case "DATA"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\Data
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\Data"


                Case "EDI"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI"

                Case "ABC"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI\ABC
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI\ABC"

                Case "BCE_PROD"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI\BCE_PROD
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI\BCE_PROD"
                Case "BCE_PROD_800"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI\BCE_PROD_800
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI\BCE_PROD_800"
                Case "DENTAIDE"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI\DENTAIDE
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI\DENTAIDE"
                Case "MDC"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI\MDC
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI\MDC"
                Case "NDC800"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI\NDC800
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI\NDC800"
                Case "PBC"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\EDI\PBC
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\EDI\PBC"

                Case "IMAGES"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\Images"

                Case "CLINICAL"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\Clinical
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\Clinical"
                Case "PATIENTDOCUMENTS"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\PATIENTDOCUMENTS
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\PATIENTDOCUMENTS"
                Case "EMPLOYEEDOCUMENTS"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\EMPLOYEEDOCUMENTS
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\EMPLOYEEDOCUMENTS"
                Case "IMAGEGALLERY"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\IMAGEGALLERY
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\IMAGEGALLERY"
                Case "IMAGESETS"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\IMAGESETS
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\IMAGESETS"
                Case "LABRX"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\LABRX
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\LABRX"
                Case "XRAYS"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\XRAYS
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\IMAGES\XRAYS"

                Case "INSIDELIVE"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\INSIDELIVE
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\INSIDELIVE"

                Case "UPDATES"
                    'Documents and Settings\All Users\Application Data\Contoso Dental\UPDATES
                    strDirectory = "Documents and Settings\All Users\Application Data\Contoso Dental\UPDATES"

                Case "PROGRAMFILES"
                    'program files
                    strDirectory = "PROGRAM FILES"

                Case "LIVEDDM"
                    'program files\LiveDDM
                    strDirectory = "PROGRAM FILES\LIVEDDM"

                ' The system-folder keys hang off the Windows folder. In the example above,
                ' "WINDOWS" gives "C:\Windows\" and "FONTS" gives "C:\Windows\FONTS\".
                Case "WINDOWS"
                    'c:\winnt
                    strDirectory = strSystemFolder

                Case "ADMINTOOLS"
                    'ADMIN TOOLS
                    strDirectory = strSystemFolder & "\ADMIN TOOLS"

                Case "FONTS"
                    'FONTS
                    strDirectory = strSystemFolder & "\FONTS"

                Case "HELP"
                    'HELP
                    strDirectory = strSystemFolder & "\HELP"
                Case "INF"
                    'INF
                    strDirectory = strSystemFolder & "\INF"

                Case "OTHER"
                    'INF\OTHER
                    strDirectory = strSystemFolder & "\INF\OTHER"
                Case "MSAGENT"
                    'MSAGENT
                    strDirectory = strSystemFolder & "\MSAGENT"
                Case "SYSTEM32"
                    'SYSTEM32
                    strDirectory = strSystemFolder & "\SYSTEM32"
                Case "DRIVERS"
                    'SYSTEM32\DRIVERS
                    strDirectory = strSystemFolder & "\SYSTEM32\DRIVERS"
                Case "RESOURCES"
                    'SYSTEM32\RESOURCES
                    strDirectory = strSystemFolder & "\SYSTEM32\RESOURCES"
                Case "1033"
                    'SYSTEM32\RESOURCES\1033
                    strDirectory = strSystemFolder & "\SYSTEM32\RESOURCES\1033"
            End Select
            ' An empty result means the key was not recognised, and UnInstallFiles then skips the
            ' directory deletion.
            If strDirectory = "" Then
                GetFolderPath = ""
            Else
                ' sSystemDrive already ends with "\" and one more is appended, so callers add only
                ' a file name. "LIVEDDM" gives "C:\PROGRAM FILES\LIVEDDM\".
                GetFolderPath = sSystemDrive + strDirectory + "\"
            End If


            Return GetFolderPath
        Catch ex As Exception
            Throw New ArgumentException(ex.Message)
        End Try
    End Function


End Module
