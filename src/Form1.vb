''' <summary>
''' Collects a profile name, an email address and a cache choice on a tabbed setup form, and turns
''' them into a profile file that outlook.exe is launched to import. The setup button first opens an
''' append-mode log in the temp folder. It then refuses to go on while any process whose name
''' contains "outlook" is running, and stops with a popup when the WMI-reported Windows version is
''' below 5.1, or is 5.1 with no service pack. Otherwise it writes the profile file into a new
''' directory under C:\ and finds Outlook's install folder in the registry under Office 11.0, 12.0
''' or 14.0. It then starts outlook with the import switch. CreatePRFFile must run before
''' StartProfileConfiguration, because the launch command is built from the directory path that
''' CreatePRFFile stores in a shared field. Apart from the version-check exit, every outcome swaps
''' the input tab for the closing tab with a message, and the finish button exits the application.
''' </summary>
Public Class Form1
    Dim thrTyping As Threading.Thread

#Region " Declarations"
#Region " Constants"

    ''' <summary>
    ''' Combined with the expanded %TEMP% folder to form the log path, so each user's log lands in
    ''' their own temp directory.
    ''' </summary>
    Const cLogFile = "RPCHTTP.log"      'Log File name
    Const ForAppending As Short = 8
    Const TemporaryFolder As Short = 2
    ''' <summary>
    ''' Used as the popup title when the operating system check fails.
    ''' </summary>
    Const cTitle = "RPC over HTTP"      'Message Box Title                       
    Const Off11FamilyCode = "{????????-6000-11D3-8CFE-0?50048383C9}"
#End Region

#Region " Variables "
    ''' <summary>
    ''' Late-bound COM objects created when the form is constructed. Instance field initializers run
    ''' in declaration order, so these must stay above the fields below that call
    ''' ExpandEnvironmentStrings and BuildPath on them.
    ''' </summary>
    Dim WshShell = CreateObject("Wscript.Shell")
    Dim fso = CreateObject("Scripting.FileSystemObject")
    Dim msi = CreateObject("WindowsInstaller.Installer")
    ''' <summary>
    ''' The log writer. It stays Nothing until the setup button opens it, and WriteLog's error
    ''' suppression silently drops any message written before then or after EndScript closes it.
    ''' </summary>
    Dim output
    Dim root As String = Application.StartupPath
    Dim sUserProfile As String = WshShell.ExpandEnvironmentStrings("%USERPROFILE%")
    Dim sTemp As String = WshShell.ExpandEnvironmentStrings("%TEMP%")
    ''' <summary>
    ''' For example, a %TEMP% of C:\Temp gives C:\Temp\RPCHTTP.log; BuildPath inserts the separator
    ''' only when one is needed.
    ''' </summary>
    Dim sLogFile As String = fso.BuildPath(sTemp, cLogFile)
    Dim srcPRFFile As String = ""   'Name of the filled PRF file used as source
    Dim dstPRFFile As String = ""   'Name of the PRF file copied to outlook\profiles
    Dim sPRFFile As String = ""     'Name of the PRF file
    Dim sExgSrvr As String = ""     'Name of the Exchange Server required for the PRF file
    Dim errors As String = ""       'Overall Errors for input file
    Dim bNeedsReboot As Boolean = False
    Dim bDebug As Boolean = False   'Echo messsages to screen??
    Dim bManual As Boolean = False
    Dim bOffice11Installed As Boolean = False

    ''' <summary>
    ''' Late-bound values filled from the WMI query by DetectOS; of these, only osSPMaj takes part
    ''' in the version check in the setup handler.
    ''' </summary>
    Dim osCSDVer
    Dim osBuild
    Dim osSPMaj
    Dim osSPMin
    Dim osLanguage
    ''' <summary>
    ''' Holds at most the first three characters of the WMI version string once DetectOS has run,
    ''' and stays Nothing if the query fails.
    ''' </summary>
    Dim osVer As String
    ''' <summary>
    ''' Set by CreatePRFFile to the new directory holding mail.prf, and read by
    ''' StartProfileConfiguration to build the import argument; it is empty until the first file is
    ''' generated.
    ''' </summary>
    Dim strDirName As String

#End Region

    ''' <summary>
    ''' Declares the user32 SetForegroundWindow export, so a window handle can be brought to the
    ''' front from managed code.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetForegroundWindow")> _
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
#End Region
#Region " Logging Functions"

    ''' <summary>
    ''' Writes the two header lines that mark the start of a run. It relies on output having been
    ''' opened by the click handler first.
    ''' </summary>
    Sub CreateLog()

        On Error Resume Next

        WriteLog("--- Logging Started ---")
        WriteLog("LogFile: " & sLogFile)

    End Sub

    ''' <summary>
    ''' Prefixes each message with the current date and time. Any failure, such as output being
    ''' Nothing or already closed, is swallowed, so logging can never stop the setup.
    ''' </summary>
    Sub WriteLog(ByVal strMessage)

        On Error Resume Next

        output.WriteLine(Now & ": " & strMessage)

    End Sub
#End Region

    ''' <summary>
    ''' Writes the complete profile file in one pass, with fixed text except for the profile name,
    ''' the email address and the cache radio button. It leaves the new directory's path in
    ''' strDirName for the later import step.
    ''' </summary>
    Private Sub CreatePRFFile(ByVal sPRFFileName As String)
        Dim file As System.IO.StreamWriter
        Dim tickTimeStamp As Long
        Dim tickFolderNamepostfix As Long
        tickTimeStamp = Now.Ticks
        tickFolderNamepostfix = Now.AddDays(2).Ticks
        ' Now is read twice, so the second number exceeds the first by at least two days of ticks
        ' (2 × 86,400 s × 10,000,000 = 1,728,000,000,000). A run at tick T gives a directory like
        ' C:\TA4R(T+1728000000000…), which is new on every click.
        strDirName = "C:\" + tickTimeStamp.ToString + "A4R" + tickFolderNamepostfix.ToString
        ' Needs write access to the root of C:; any exception here or while writing propagates out
        ' to the click handler, since this method has no handler of its own.
        System.IO.Directory.CreateDirectory(strDirName)
        Dim strPRFFilePath As String = strDirName + "\" + sPRFFileName
        WriteLog("Generating PRF File ======== ")
        WriteLog("Directory: " & Application.StartupPath)
        ' A new StreamWriter truncates any existing file of that name, though the directory is
        ' freshly created on each run anyway.
        file = New System.IO.StreamWriter(strPRFFilePath)

        file.WriteLine(";Automatically generated PRF file from the Microsoft Office Customization and Installation Wizard")
        file.WriteLine("")

        file.WriteLine("; **************************************************************")
        file.WriteLine("; Section 1 - Profile Defaults")
        file.WriteLine("; **************************************************************")
        file.WriteLine("")

        ' Lines starting with a semicolon are comments in the generated file. The profile name
        ' comes straight from the textbox, so an empty box writes an empty ProfileName value.
        file.WriteLine("[General]")
        file.WriteLine("Custom=1")
        file.WriteLine("DefaultProfile=Yes")
        file.WriteLine(";OverwriteProfile=Append")
        file.WriteLine("OverwriteProfile=Yes")
        file.WriteLine("ProfileName=" + txtProfile.Text)
        file.WriteLine("ModifyDefaultProfileIfPresent=False")
        file.WriteLine(";Above two are added for customisation")
        file.WriteLine(";ModifyDefaultProfileIfPresent=TRUE")
        file.WriteLine("ModifyDefaultProfileIfPresent=FALSE")
        file.WriteLine("")

        file.WriteLine("; **************************************************************")
        file.WriteLine("; Section 2 - Services in Profile")
        file.WriteLine("; **************************************************************")
        file.WriteLine("")

        ' Each key here names a section written in section 4 ([ServiceX], [ServiceEGS],
        ' [Service1]). Each value names a mapping section written in section 6, which gives the
        ' property type and tag for that section's keys.
        file.WriteLine("[Service List]")
        file.WriteLine("ServiceX=Microsoft Outlook Client")
        file.WriteLine("ServiceEGS=Exchange Global Section")
        file.WriteLine("Service1=Microsoft Exchange Server")
        file.WriteLine("ServiceEGS=Exchange Global Section")
        file.WriteLine("")

        file.WriteLine(";***************************************************************")
        file.WriteLine("; Section 3 - List of internet accounts")
        file.WriteLine(";***************************************************************")
        file.WriteLine("")
        file.WriteLine("[Internet Account List]")
        file.WriteLine("")

        file.WriteLine(";***************************************************************")
        file.WriteLine("; Section 4 - Default values for each service.")
        file.WriteLine(";***************************************************************")
        file.WriteLine("")

        file.WriteLine("[ServiceX]")
        ' A checked cache radio button writes 0x00000002 and any other state writes 0x00000001;
        ' the mapping in section 6 stores this as the PT_LONG property 0x041f.
        If rbCache.Checked = True Then
            file.WriteLine("CachedExchangeMode=0x00000002")
        Else
            file.WriteLine("CachedExchangeMode=0x00000001")
        End If
        file.WriteLine("CachedExchangeSlowDetect=TRUE")
        file.WriteLine("")

        file.WriteLine("[ServiceEGS]")
        file.WriteLine("CachedExchangeConfigFlags=0x00000100")

        ' Each placeholder line is kept as a comment and followed by the value actually used. Here
        ' that value is the email textbox text, inserted without escaping or validation.
        file.WriteLine(";MailboxName=%%USERUPN%%")
        file.WriteLine("MailboxName=" + txtEmail.Text)

        file.WriteLine(";HomeServer=%%EXCHANGESERVERNAME%%")
        ' The home server, proxy server and principal name below are fixed, so only the mailbox
        ' name varies between users.
        file.WriteLine("HomeServer=mailbox.provider.example")

        file.WriteLine(";RPCoverHTTPflags=0x002f")
        ' Written as a PT_LONG through the [Exchange Global Section] mapping, together with the
        ' auth scheme value further down.
        file.WriteLine("RPCoverHTTPflags=0x003f")

        file.WriteLine(";RPCProxyServer=%%EXCHANGE%%")
        file.WriteLine("RPCProxyServer=rpcproxy.provider.example")

        file.WriteLine(";RPCProxyPrincipalName=msstd:%%EXCHANGE%%")
        file.WriteLine("RPCProxyPrincipalName=msstd:rpcproxy.provider.example")

        file.WriteLine(";RPCProxyAuthScheme=1")
        file.WriteLine("RPCProxyAuthScheme=2")
        file.WriteLine("UseLocalCopyOfMailbox=0x00000184" & vbTab & ";cached mode")
        file.WriteLine("")

        ' The email text fills both MailboxName and AccountName; these resolve through the
        ' [Microsoft Exchange Server] mapping.
        file.WriteLine("[Service1]")
        file.WriteLine("OverwriteExistingService=No")
        file.WriteLine("UniqueService=Yes")
        file.WriteLine(";MailboxName=%%USERUPN%%")
        file.WriteLine("MailboxName=" + txtEmail.Text)
        file.WriteLine(";HomeServer=%%EXCHANGESERVERNAME%%")
        file.WriteLine("HomeServer=mailbox.provider.example")
        file.WriteLine(";AccountName=%%SERVICENAME%%")
        file.WriteLine("AccountName=" + txtEmail.Text)
        file.WriteLine("")

        file.WriteLine(";***************************************************************")
        file.WriteLine("; Section 5 - Values for each internet account.")
        file.WriteLine(";***************************************************************")
        file.WriteLine("")


        file.WriteLine(";***************************************************************")
        file.WriteLine("; Section 6 - Mapping for profile properties")
        file.WriteLine(";***************************************************************")
        file.WriteLine("")

        ' Section 6 pairs each key with a property type and tag. For example, MailboxName in
        ' [ServiceEGS] reaches [Exchange Global Section] through the service list and becomes
        ' PT_STRING8 0x6607.
        file.WriteLine("[Microsoft Exchange Server]")
        file.WriteLine("ServiceName=MSEMS")
        file.WriteLine("MDBGUID=5494A1C0297F101BA58708002B2A2517")
        file.WriteLine("MailboxName=PT_STRING8,0x6607")
        file.WriteLine("HomeServer=PT_STRING8,0x6608")
        file.WriteLine("OfflineAddressBookPath=PT_STRING8,0x660E")
        file.WriteLine("OfflineFolderPath=PT_STRING8,0x6610")
        file.WriteLine("")

        file.WriteLine("[Exchange Global Section]")
        file.WriteLine("SectionGUID=13dbb0c8aa05101a9bb000aa002fc45a")
        file.WriteLine("MailboxName=PT_STRING8,0x6607")
        file.WriteLine("HomeServer=PT_STRING8,0x6608")
        file.WriteLine("RPCoverHTTPflags=PT_LONG,0x6623")
        file.WriteLine("RPCProxyServer=PT_UNICODE,0x6622")
        file.WriteLine("RPCProxyPrincipalName=PT_UNICODE,0x6625")
        file.WriteLine("RPCProxyAuthScheme=PT_LONG,0x6627")
        file.WriteLine("CachedExchangeConfigFlags=PT_LONG,0x6629")
        file.WriteLine("UseLocalCopyOfMailbox=PT_LONG,0x6601" & vbTab & ";cached mode")
        file.WriteLine("")

        file.WriteLine("[Microsoft Mail]")
        file.WriteLine("ServiceName=MSFS")
        file.WriteLine("ServerPath=PT_STRING8,0x6600")
        file.WriteLine("Mailbox=PT_STRING8,0x6601")
        file.WriteLine("Password=PT_STRING8,0x67f0")
        file.WriteLine("RememberPassword=PT_BOOLEAN,0x6606")
        file.WriteLine("ConnectionType=PT_LONG,0x6603")
        file.WriteLine("UseSessionLog=PT_BOOLEAN,0x6604")
        file.WriteLine("SessionLogPath=PT_STRING8,0x6605")
        file.WriteLine("EnableUpload=PT_BOOLEAN,0x6620")
        file.WriteLine("EnableDownload=PT_BOOLEAN,0x6621")
        file.WriteLine("UploadMask=PT_LONG,0x6622")
        file.WriteLine("NetBiosNotification=PT_BOOLEAN,0x6623")
        file.WriteLine("NewMailPollInterval=PT_STRING8,0x6624")
        file.WriteLine("DisplayGalOnly=PT_BOOLEAN,0x6625")
        file.WriteLine("UseHeadersOnLAN=PT_BOOLEAN,0x6630")
        file.WriteLine("UseLocalAdressBookOnLAN=PT_BOOLEAN,0x6631")
        file.WriteLine("UseExternalToHelpDeliverOnLAN=PT_BOOLEAN,0x6632")
        file.WriteLine("UseHeadersOnRAS=PT_BOOLEAN,0x6640")
        file.WriteLine("UseLocalAdressBookOnRAS=PT_BOOLEAN,0x6641")
        file.WriteLine("UseExternalToHelpDeliverOnRAS=PT_BOOLEAN,0x6639")
        file.WriteLine("ConnectOnStartup=PT_BOOLEAN,0x6642")
        file.WriteLine("DisconnectAfterRetrieveHeaders=PT_BOOLEAN,0x6643")
        file.WriteLine("DisconnectAfterRetrieveMail=PT_BOOLEAN,0x6644")
        file.WriteLine("DisconnectOnExit=PT_BOOLEAN,0x6645")
        file.WriteLine("DefaultDialupConnectionName=PT_STRING8,0x6646")
        file.WriteLine("DialupRetryCount=PT_STRING8,0x6648")
        file.WriteLine("DialupRetryDelay=PT_STRING8,0x6649")
        file.WriteLine("")

        file.WriteLine("[Personal Folders]")
        file.WriteLine("ServiceName=MSPST MS")
        file.WriteLine("Name=PT_STRING8,0x3001")
        file.WriteLine("PathToPersonalFolders=PT_STRING8,0x6700 ")
        file.WriteLine("RememberPassword=PT_BOOLEAN,0x6701")
        file.WriteLine("EncryptionType=PT_LONG,0x6702")
        file.WriteLine("Password=PT_STRING8,0x6703")
        file.WriteLine("")

        file.WriteLine("[Unicode Personal Folders]")
        file.WriteLine("ServiceName=MSUPST MS")
        file.WriteLine("Name=PT_UNICODE,0x3001")
        file.WriteLine("PathToPersonalFolders=PT_STRING8,0x6700 ")
        file.WriteLine("RememberPassword=PT_BOOLEAN,0x6701")
        file.WriteLine("EncryptionType=PT_LONG,0x6702")
        file.WriteLine("Password=PT_STRING8,0x6703")
        file.WriteLine("")

        file.WriteLine("[Outlook Address Book]")
        file.WriteLine("ServiceName=CONTAB")
        file.WriteLine("")

        file.WriteLine("[LDAP Directory]")
        file.WriteLine("ServiceName=EMABLT")
        file.WriteLine("ServerName=PT_STRING8,0x6600")
        file.WriteLine("UserName=PT_STRING8,0x6602")
        file.WriteLine("UseSSL=PT_BOOLEAN,0x6613")
        file.WriteLine("UseSPA=PT_BOOLEAN,0x6615")
        file.WriteLine("DisableVLV=PT_LONG,0x6616")
        file.WriteLine("DisplayName=PT_STRING8,0x3001")
        file.WriteLine("ConnectionPort=PT_STRING8,0x6601")
        file.WriteLine("SearchTimeout=PT_STRING8,0x6607")
        file.WriteLine("MaxEntriesReturned=PT_STRING8,0x6608")
        file.WriteLine("SearchBase=PT_STRING8,0x6603")
        file.WriteLine("")

        file.WriteLine("[Microsoft Outlook Client]")
        file.WriteLine("SectionGUID=0a0d020000000000c000000000000046")
        file.WriteLine("FormDirectoryPage=PT_STRING8,0x0270")
        file.WriteLine("WebServicesLocation=PT_STRING8,0x0271")
        file.WriteLine("ComposeWithWebServices=PT_BOOLEAN,0x0272")
        file.WriteLine("PromptWhenUsingWebServices=PT_BOOLEAN,0x0273")
        file.WriteLine("OpenWithWebServices=PT_BOOLEAN,0x0274")
        file.WriteLine("CachedExchangeMode=PT_LONG,0x041f")
        file.WriteLine("CachedExchangeSlowDetect=PT_BOOLEAN,0x0420")
        file.WriteLine("")

        file.WriteLine("[Personal Address Book]")
        file.WriteLine("ServiceName=MSPST AB")
        file.WriteLine("NameOfPAB=PT_STRING8,0x001e3001")
        file.WriteLine("Path=PT_STRING8,0x001e6600")
        file.WriteLine("ShowNamesBy=PT_LONG,0x00036601")
        file.WriteLine("")

        file.WriteLine("; ************************************************************************")
        file.WriteLine("; Section 7 - Mapping for internet account properties.  DO NOT MODIFY.")
        file.WriteLine("; ************************************************************************")
        file.WriteLine("")

        ' The [Internet Account List] written earlier is empty, so no account section refers to
        ' these mappings; they are written as fixed text.
        file.WriteLine("[I_Mail]")
        file.WriteLine("AccountType=POP3")
        file.WriteLine(";--- POP3 Account Settings ---")
        file.WriteLine("AccountName=PT_UNICODE,0x0002")
        file.WriteLine("DisplayName=PT_UNICODE,0x000B")
        file.WriteLine("EmailAddress=PT_UNICODE,0x000C")
        file.WriteLine(";--- POP3 Account Settings ---")
        file.WriteLine("POP3Server=PT_UNICODE,0x0100")
        file.WriteLine("POP3UserName=PT_UNICODE,0x0101")
        file.WriteLine("POP3UseSPA=PT_LONG,0x0108")
        file.WriteLine("Organization=PT_UNICODE,0x0107")
        file.WriteLine("ReplyEmailAddress=PT_UNICODE,0x0103")
        file.WriteLine("POP3Port=PT_LONG,0x0104")
        file.WriteLine("POP3UseSSL=PT_LONG,0x0105")
        file.WriteLine("; --- SMTP Account Settings ---")
        file.WriteLine("SMTPServer=PT_UNICODE,0x0200")
        file.WriteLine("SMTPUseAuth=PT_LONG,0x0203")
        file.WriteLine("SMTPAuthMethod=PT_LONG,0x0208")
        file.WriteLine("SMTPUserName=PT_UNICODE,0x0204")
        file.WriteLine("SMTPUseSPA=PT_LONG,0x0207")
        file.WriteLine("ConnectionType=PT_LONG,0x000F")
        file.WriteLine("ConnectionOID=PT_UNICODE,0x0010")
        file.WriteLine("SMTPPort=PT_LONG,0x0201")
        file.WriteLine("SMTPUseSSL=PT_LONG,0x0202")
        file.WriteLine("ServerTimeOut=PT_LONG,0x0209")
        file.WriteLine("LeaveOnServer=PT_LONG,0x1000")
        file.WriteLine("")

        file.WriteLine("[IMAP_I_Mail]")
        file.WriteLine("AccountType=IMAP")
        file.WriteLine(";--- IMAP Account Settings ---")
        file.WriteLine("AccountName=PT_UNICODE,0x0002")
        file.WriteLine("DisplayName=PT_UNICODE,0x000B")
        file.WriteLine("EmailAddress=PT_UNICODE,0x000C")
        file.WriteLine(";--- IMAP Account Settings ---")
        file.WriteLine("IMAPServer=PT_UNICODE,0x0100")
        file.WriteLine("IMAPUserName=PT_UNICODE,0x0101")
        file.WriteLine("IMAPUseSPA=PT_LONG,0x0108")
        file.WriteLine("Organization=PT_UNICODE,0x0107")
        file.WriteLine("ReplyEmailAddress=PT_UNICODE,0x0103")
        file.WriteLine("IMAPPort=PT_LONG,0x0104")
        file.WriteLine("IMAPUseSSL=PT_LONG,0x0105")
        file.WriteLine("; --- SMTP Account Settings ---")
        file.WriteLine("SMTPServer=PT_UNICODE,0x0200")
        file.WriteLine("SMTPUseAuth=PT_LONG,0x0203")
        file.WriteLine("SMTPAuthMethod=PT_LONG,0x0208")
        file.WriteLine("SMTPUserName=PT_UNICODE,0x0204")
        file.WriteLine("SMTPUseSPA=PT_LONG,0x0207")
        file.WriteLine("ConnectionType=PT_LONG,0x000F")
        file.WriteLine("ConnectionOID=PT_UNICODE,0x0010")
        file.WriteLine("SMTPPort=PT_LONG,0x0201")
        file.WriteLine("SMTPUseSSL=PT_LONG,0x0202")
        file.WriteLine("ServerTimeOut=PT_LONG,0x0209")
        file.WriteLine("CheckNewImap=PT_LONG,0x1100")
        file.WriteLine("RootFolder=PT_UNICODE,0x1101")
        file.WriteLine("")

        file.WriteLine("[INET_HTTP]")
        file.WriteLine("AccountType=HOTMAIL")
        file.WriteLine("Account=PT_UNICODE,0x0002")
        file.WriteLine("HttpServer=PT_UNICODE,0x0100")
        file.WriteLine("UserName=PT_UNICODE,0x0101")
        file.WriteLine("Organization=PT_UNICODE,0x0107")
        file.WriteLine("UseSPA=PT_LONG,0x0108")
        file.WriteLine("TimeOut=PT_LONG,0x0209")
        file.WriteLine("Reply=PT_UNICODE,0x0103")
        file.WriteLine("EmailAddress=PT_UNICODE,0x000C")
        file.WriteLine("FullName=PT_UNICODE,0x000B")
        file.WriteLine("Connection Type=PT_LONG,0x000F")
        file.WriteLine("ConnectOID=PT_UNICODE,0x0010")
        file.WriteLine("")

        ' Closing flushes the buffered text and releases the file, so outlook.exe can open it
        ' during the import that follows.
        file.Close()
        WriteLog("PRF File Generated======= ")

    End Sub
#Region " Exit Codes "

    ''' <summary>
    ''' Called only from the operating system check failure path. It writes the closing marker and
    ''' then closes output, after which every WriteLog call is silently dropped.
    ''' </summary>
    Sub EndScript(ByVal retcode)

        On Error Resume Next

        ' Writes the closing log lines and closes the writer, so a retry can open the log again.
        WriteLog("--- Logging Complete ---")
        WriteLog("")
        output.Close()

        StatusMIF("", 1)

    End Sub
    Sub StatusMIF(ByVal strMsg, ByVal statusCode)
    End Sub
#End Region

#Region " Detect OS"
    'Detect OS Service Pack Version
    Function DetectOS()
        Dim objWMIService
        Dim objItems
        Dim objItem

        On Error Resume Next

        ' Errors are suppressed for the whole function. If the WMI connection or query fails,
        ' osVer stays Nothing, Val gives 0, and the caller's version check then treats the system
        ' as unsupported.
        objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}root/cimv2")
        objItems = objWMIService.ExecQuery("Select * from Win32_OperatingSystem")

        ' Each returned instance overwrites the same fields, so if more than one is returned, the
        ' last instance read is what remains.
        For Each objItem In objItems

            osVer = objItem.Version
            'Truncate minor version number, just keep Major.Minor
            If (Len(osVer) >= 3) Then
                ' Keeps the first three characters: "5.1.2600" becomes "5.1" and "6.1.7601"
                ' becomes "6.1". "10.0.19045" becomes "10.", which Val still reads as 10.
                osVer = (Mid(osVer, 1, 3))
            End If
            WriteLog("Operating System Version: " & osVer)

            osBuild = objItem.BuildNumber
            WriteLog("Operating System Build: " & osBuild)

            osCSDVer = objItem.CSDVersion

            osSPMaj = objItem.ServicePackMajorVersion
            WriteLog("Operating System SP: " & osSPMaj)

            osSPMin = objItem.ServicePackMinorVersion
            WriteLog("Operating System Minor SP: " & osSPMin)

            osLanguage = objItem.OSLanguage
            WriteLog("Operating System Language: " & osLanguage)

        Next

    End Function

#End Region

#Region " Server - Specific Detection "

    ''' <summary>
    ''' Joins the application's startup folder with the current sPRFFile name into srcPRFFile,
    ''' logging both; with sPRFFile empty, the result is just the folder.
    ''' </summary>
    Sub ServerCheck()

        Err.Clear()
        On Error Resume Next

        'Set source PRF File path
        WriteLog("PRF File: " & sPRFFile)
        srcPRFFile = fso.BuildPath(root, sPRFFile)
        WriteLog("Source PRF File: " & srcPRFFile)

    End Sub

#End Region

#Region " MSI Product Code Functions"

    ''' <summary>
    ''' Tries Outlook's InstallRoot Path value under HKLM for Office 11.0, then 12.0, then 14.0, and
    ''' stops at the first non-empty result. A Nothing string compares equal to "" in VB, so a
    ''' missing key falls through to the next version. When all three miss, the result is whatever
    ''' the last lookup returned, which is Nothing for an absent key, and that is what the click
    ''' handler tests for. The sErrInfo variable is shared by all three lookups.
    ''' </summary>
    Public Function GetInstallPath() As String

        Dim sKey As String = "Software\Microsoft\office\11.0\Outlook\InstallRoot"
        Dim sSubKey As String = "Path"
        Dim sErrInfo As String = ""
        Dim bPathFound As Boolean
        bPathFound = False
        GetInstallPath = "Outlook not installed"
        ' Search for office path in office11.0
        GetInstallPath = RegValue(Microsoft.Win32.RegistryHive.LocalMachine, sKey, sSubKey, sErrInfo)
        If GetInstallPath <> "" Then
            bPathFound = True
        Else
            ' Search for office path in office12.0
            sKey = "Software\Microsoft\office\12.0\Outlook\InstallRoot"
            GetInstallPath = RegValue(Microsoft.Win32.RegistryHive.LocalMachine, sKey, sSubKey, sErrInfo)
            If GetInstallPath <> "" Then
                bPathFound = True
            Else
                ' Search for office path in office14.0
                sKey = "Software\Microsoft\office\14.0\Outlook\InstallRoot"
                GetInstallPath = RegValue(Microsoft.Win32.RegistryHive.LocalMachine, sKey, sSubKey, sErrInfo)
                If GetInstallPath <> "" Then bPathFound = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads one value from the given hive and key, returning Nothing when the key or value is
    ''' absent. Failures are reported through ErrInfo, not thrown. ErrInfo is not cleared on entry,
    ''' so a caller that reuses one variable keeps any earlier message.
    ''' </summary>
    Public Function RegValue(ByVal Hive As Microsoft.Win32.RegistryHive, _
        ByVal Key As String, _
        ByVal ValueName As String, _
        Optional ByRef ErrInfo As String = "") As String

        Dim objParent As Microsoft.Win32.RegistryKey
        Dim objSubkey As Microsoft.Win32.RegistryKey
        Dim sAns As String
        ' A hive not listed here leaves objParent as Nothing. OpenSubKey then throws a
        ' NullReferenceException, which the Catch turns into an ErrInfo message.
        Select Case Hive
            Case Microsoft.Win32.RegistryHive.ClassesRoot
                objParent = Microsoft.Win32.Registry.ClassesRoot
            Case Microsoft.Win32.RegistryHive.CurrentConfig
                objParent = Microsoft.Win32.Registry.CurrentConfig
            Case Microsoft.Win32.RegistryHive.CurrentUser
                objParent = Microsoft.Win32.Registry.CurrentUser
            Case Microsoft.Win32.RegistryHive.DynData
                objParent = Microsoft.Win32.Registry.DynData
            Case Microsoft.Win32.RegistryHive.LocalMachine
                objParent = Microsoft.Win32.Registry.LocalMachine
            Case Microsoft.Win32.RegistryHive.PerformanceData
                objParent = Microsoft.Win32.Registry.PerformanceData
            Case Microsoft.Win32.RegistryHive.Users
                objParent = Microsoft.Win32.Registry.Users
        End Select
        Try
            ' OpenSubKey with one argument opens the key read-only and returns Nothing when the
            ' key does not exist.
            objSubkey = objParent.OpenSubKey(Key)
            If Not objSubkey Is Nothing Then
                ' GetValue returns Nothing for an absent value. CType turns a numeric value into
                ' its text, while a multi-string value throws InvalidCastException, which is
                ' caught below.
                sAns = CType(objSubkey.GetValue(ValueName), String)
            End If
        Catch e As Exception
            ErrInfo = e.Message
        Finally
            If Not objSubkey Is Nothing Then objSubkey.Close()
            ' In VB, Nothing equals "", so an absent value with no exception gets the default
            ' message.
            If (ErrInfo = "") And (sAns = "") Then
                ErrInfo = "No value found for requested registry key"
            End If
        End Try
        Return sAns
    End Function

#End Region

    ''' <summary>
    ''' Starts outlook.exe with the import switch pointing at mail.prf in the directory
    ''' CreatePRFFile made. The install path is concatenated directly, so it must end in a
    ''' backslash, as a registry Path value such as ...\OFFICE11\ does.
    ''' </summary>
    Public Sub StartProfileConfiguration(ByVal strInstallPath As String)
        Dim si As New System.Diagnostics.ProcessStartInfo

        si.FileName = strInstallPath & "outlook.exe"
        ' The file name is fixed here and must match the sPRFFile value that the click handler
        ' passes to CreatePRFFile.
        Dim cmdLine As String = "/importprf " & strDirName & "\mail.prf"
        si.Arguments = cmdLine
        si.WindowStyle = ProcessWindowStyle.Normal
        ' Throws a Win32Exception if the executable is not found at the built path, and nothing
        ' here catches it.
        System.Diagnostics.Process.Start(si)
        ' Blocks the UI thread for seven seconds after launch, so the form does not repaint or
        ' respond until the sleep ends.
        System.Threading.Thread.Sleep(7 * 1000)
    End Sub
#Region "SendKeys.Send"
    Private Sub btnSetupNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetupNext.Click
        ' The log is opened in append mode before any WriteLog call, so earlier runs stay in the
        ' same file. Only EndScript closes it, so every line is flushed as it is written.
        output = New System.IO.StreamWriter(sLogFile, True) With {.AutoFlush = True}
        sPRFFile = "mail.prf"

        CreateLog()
        WriteLog("Root: " & root)
        WriteLog("Temporary Directory: " & sTemp)
        WriteLog("UserProfile: " & sUserProfile)

        ' The match is a case-insensitive substring test, so any process whose name contains
        ' "outlook" blocks setup.
        If (Me.IsProcessOpen("outlook")) = True Then
            MsgBox("Outlook is running on the system. Please close outlook and try again.", MsgBoxStyle.Critical)
            lblCongrateMsg.Text = "Outlook is running on the system. Please close outlook and try again."
            ' The closing tab is removed on load; adding it back, then removing the input tab,
            ' leaves it as the only page. Cancel and the other outcomes use the same swap.
            tabSetup.TabPages.Add(tabCongrates)
            tabSetup.Controls("tabCongrates").Show()
            tabSetup.TabPages.Remove(tabGetInfo)
        Else
            DetectOS()

            ' Val("5.0") = 5.0 < 5.1 fails. "5.1" with service pack 0 fails. "5.1" with service
            ' pack 1 or higher passes, as does "6.1" or "10.". A failed query gives Val = 0, which
            ' fails.
            If ((Val(osVer) < 5.1) Or ((osVer = "5.1") And (osSPMaj < 1))) Then
                WriteLog("Operating System does not support RPC over HTTP.")
                WshShell.Popup("In order to work, RPC over HTTP requires Windows XP SP2.  Go to http://windowsupdate.microsoft.com to install Windows XP SP2.", 0, cTitle)
                EndScript(1012)
                Exit Sub
            End If
            ' The profile file is written before the install lookup, so the directory and file
            ' exist even when Outlook is then reported missing.
            CreatePRFFile(sPRFFile)
            Dim strInstallPath As String = GetInstallPath()
            ' Relies on GetInstallPath returning Nothing when none of the three registry keys hold
            ' a value; an empty string would instead reach the launch branch.
            If strInstallPath Is Nothing Then
                MsgBox("Outlook not installed in the system. Please install outlook and try again.", MsgBoxStyle.Critical)
                lblCongrateMsg.Text = "Configuration Failed. Please install outlook and try again."
                tabSetup.TabPages.Add(tabCongrates)
                tabSetup.Controls("tabCongrates").Show()
                tabSetup.TabPages.Remove(tabGetInfo)
            Else
                StartProfileConfiguration(strInstallPath)
                tabSetup.TabPages.Add(tabCongrates)
                tabSetup.Controls("tabCongrates").Show()
                tabSetup.TabPages.Remove(tabGetInfo)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Removes the closing tab at startup, so only the input tab shows until an outcome adds the
    ''' closing tab back.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtProfile.Focus()
        tabSetup.TabPages.Remove(tabCongrates)

    End Sub

    ''' <summary>
    ''' Shows the closing tab with a cancel message; no log, file or process is created on this
    ''' path.
    ''' </summary>
    Private Sub btnSetupCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetupCancel.Click
        tabSetup.TabPages.Add(tabCongrates)
        lblCongrateMsg.Text = "Setup cancelled by user."
        tabSetup.Controls("tabCongrates").Show()
        tabSetup.TabPages.Remove(tabGetInfo)
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        Application.Exit()
    End Sub
    ''' <summary>
    ''' Uses Contains rather than an exact compare, so a longer process name that includes the
    ''' search text also counts. An empty name matches every process, so the result is True whenever
    ''' any process is listed.
    ''' </summary>
    Public Function IsProcessOpen(ByVal name As String) As Boolean

        'here we're going to get a list of all running processes on
        'the computer and loop through each one of them
        For Each clsProcess As Process In Process.GetProcesses()

            'now check to see if the name of the process is the one
            'we're looking for.  We also convert it to upper case
            'so we're sure of a case-insensitive comparison
            If clsProcess.ProcessName.ToUpper.Contains(name.ToUpper) Then

                'return True if we find it
                Return True

            End If

        Next

        'if we didn't find the process then return false
        Return False
    End Function

End Class
