' Shows an about box with the application's product version, the Windows name and version read
' from the local machine registry, and clickable support links. On load the form fixes its border,
' fills the version fields through GetWinVersion2 and clears the status bar. The three link labels
' share one status label. Hovering over a link writes its target there through StatusLblSet, and
' leaving clears it through StatusLblReset. A click passes the target to the shell, which opens
' the default browser or mail program.
Imports Microsoft.Win32
Public Class frm_Z9_Version

    ''' <summary>
    ''' Byte sizes written into dwOSVersionInfoSize so that GetVersionEx can tell whether the
    ''' extended or the basic layout is being passed.
    ''' </summary>
    Private Const OSVERSIONINFOEX_SIZE As Short = 156
    Private Const OSVERSIONINFO_SIZE As Short = 148


    Private Const VER_PLATFORM_WIN32s As Byte = 0
    Private Const VER_PLATFORM_WIN32_WINDOWS As Byte = 1
    Private Const VER_PLATFORM_WIN32_NT As Byte = 2

    Private Const VER_NT_WORKSTATION As Short = 1
    Private Const VER_NT_DOMAIN_CONTROLLER As Short = 2
    Private Const VER_NT_SERVER As Short = 3

    Private Const VER_SUITE_PERSONAL As Short = &H200S
    Private Const VER_SUITE_DATACENTER As Short = &H80S
    Private Const VER_SUITE_ENTERPRISE As Short = 2
    Private Const VER_SUITE_BLADE As Short = &H400S

    ''' <summary>
    ''' Interop layout passed by reference to GetVersionEx. The fixed 128-character szCSDVersion
    ''' field keeps the offsets of the service pack, suite and product fields that follow it.
    ''' </summary>
    Public Structure OSVERSIONINFOEX
        Public dwOSVersionInfoSize As Integer
        Public dwMajorVersion As Integer
        Public dwMinorVersion As Integer
        Public dwBuildNumber As Integer
        Public dwPlatformId As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=128)> _
           Public szCSDVersion As String
        Public wServicePackMajor As Short
        Public wServicePackMinor As Short
        Public wSuiteMask As Short
        Public wProductType As Byte
        Public wReserved As Byte
    End Structure

    ''' <summary>
    ''' Binds to the ANSI entry point, so szCSDVersion is marshalled as single-byte characters. A
    ''' zero return means the call failed.
    ''' </summary>
    Declare Function GetVersionEx Lib "Kernel32.dll" Alias "GetVersionExA" (ByRef o As OSVERSIONINFOEX) As Integer


    Public Sub New()
        MyBase.New()
        InitializeComponent()
        '画面中央表示
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Runs once when the form first loads, so the fields are filled before the form is shown.
    ''' </summary>
    Private Sub frm_99_Version_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FormBorderStyle = FormBorderStyle.FixedSingle

        'ProductVersion プロパティを使用して、バージョンを取得します。
        txt_SP_Version.Text = Application.ProductVersion

        GetWinVersion2()

        StatusLblReset()

    End Sub

    ''' <summary>
    ''' Reads the build number first because it decides which registry values name the OS. Builds
    ''' below 22000 use WindowsProductName and WindowsVersion, and all others use OsName and
    ''' OsDisplayVersion. A missing OsBuildNumber becomes an empty string through CStr, which Val
    ''' turns into 0, so it takes the first branch.
    ''' </summary>
    Private Sub GetWinVersion2()

        Dim RegKey As Microsoft.Win32.RegistryKey

        'WindowsNTの判定
        RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
            "SOFTWARE\Microsoft\Windows NT\CurrentVersion", False)


        'Windows 11用に追加
        Dim sOsBuildNumber As String = CStr(RegKey.GetValue("OsBuildNumber"))
        ' Example: "19045" gives 19045, which is below 22000, so the first branch runs, while
        ' "22631" goes to the Else branch.
        If Val(sOsBuildNumber) < 22000 Then
            'Windows 10以前用
            txt_OS_Name.Text _
                = CStr(RegKey.GetValue("WindowsProductName"))

            txt_OS_Version.Text _
                = CStr(RegKey.GetValue("WindowsVersion"))
        Else
            txt_OS_Name.Text _
                = CStr(RegKey.GetValue("OsName"))

            txt_OS_Version.Text _
                = "(Version " & CStr(RegKey.GetValue("OsDisplayVersion"))
        End If

        ' The key was opened read-only (False) and is closed here once both values have been
        ' copied into the text boxes.
        RegKey.Close()

    End Sub
    ''' <summary>
    ''' Asks for the extended structure first and retries with the basic size if that is refused. It
    ''' then maps dwPlatformId to a name, and the results stay in local variables.
    ''' </summary>
    Private Sub GetWinVersion()

        Dim os As OSVERSIONINFOEX
        Dim ret As Integer
        Dim RegKey As Microsoft.Win32.RegistryKey

        os = New OSVERSIONINFOEX
        os.dwOSVersionInfoSize = OSVERSIONINFOEX_SIZE
        ret = GetVersionEx(os)

        ' A zero result means the extended size was refused, so the same structure is sent again
        ' declaring the smaller layout.
        If (ret = 0) Then
            os.dwOSVersionInfoSize = OSVERSIONINFO_SIZE
            GetVersionEx(os)
        End If

        RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
             "SOFTWARE\Microsoft\Windows NT\CurrentVersion", False)

        ' NTの詳細名
        Dim verName As String = CStr(RegKey.GetValue("CurrentVersion"))


        RegKey.Close()

        Dim osName As String = "Unknown Windows"
        If (os.dwPlatformId = VER_PLATFORM_WIN32_WINDOWS) Then
            osName = "Win32Windows"
        ElseIf (os.dwPlatformId = VER_PLATFORM_WIN32_NT) Then
            osName = "Win32NT"
        End If

    End Sub


    Private Sub txt_SP_URL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles txt_SP_URL.LinkClicked
        ' Marks the link as visited so it is drawn in the visited colour from now on.
        txt_SP_URL.LinkVisited = True
        '既定のブラウザを開く
        System.Diagnostics.Process.Start("http://www.vendor.example")

    End Sub

    ''' <summary>
    ''' Each time the form is activated the Quit button takes focus, so Enter or Space closes the
    ''' form.
    ''' </summary>
    Private Sub frm_99_Version_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        btn_Quit.Focus()
    End Sub

    Private Sub txt_SP_Mail_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles txt_SP_Mail.LinkClicked
        ' 既定のメールプログラムを起動
        System.Diagnostics.Process.Start("mailto:spsupport@vendor.example")

    End Sub

    Private Sub btn_Quit_Click(sender As System.Object, e As System.EventArgs) Handles btn_Quit.Click
        Close()
    End Sub

    Private Sub txt_SP_Version_Click(sender As System.Object, e As System.EventArgs) Handles txt_SP_Version.Click

    End Sub

    Private Sub txt_SP_SUPPORT_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles txt_SP_SUPPORT.LinkClicked
        txt_SP_SUPPORT.LinkVisited = True
        System.Diagnostics.Process.Start("https://support.vendor.example/")
    End Sub

    ''' <summary>
    ''' Clears the status bar. It is called on load and whenever the pointer leaves any of the three
    ''' links.
    ''' </summary>
    Private Sub StatusLblReset()
        StatusLabel.Text = ""
    End Sub

    Private Sub txt_SP_SUPPORT_MouseHover(sender As Object, e As System.EventArgs) Handles txt_SP_SUPPORT.MouseHover
        StatusLblSet("http://remote.vendor.example/support")
    End Sub

    Private Sub txt_SP_SUPPORT_MouseLeave(sender As System.Object, e As System.EventArgs) Handles txt_SP_SUPPORT.MouseLeave
        StatusLblReset()
    End Sub
    ''' <summary>
    ''' The one place that writes status bar text, used by the hover handlers of all three links.
    ''' </summary>
    Private Sub StatusLblSet(strVal As String)
        StatusLabel.Text = strVal

    End Sub

    Private Sub txt_SP_URL_MouseHover(sender As Object, e As System.EventArgs) Handles txt_SP_URL.MouseHover
        StatusLblSet("http://www.vendor.example")

    End Sub

    Private Sub txt_SP_URL_MouseLeave(sender As System.Object, e As System.EventArgs) Handles txt_SP_URL.MouseLeave
        StatusLblReset()

    End Sub

    Private Sub txt_SP_Mail_MouseHover(sender As Object, e As System.EventArgs) Handles txt_SP_Mail.MouseHover
        StatusLblSet("spsupport@vendor.example")

    End Sub

    Private Sub txt_SP_Mail_MouseLeave(sender As System.Object, e As System.EventArgs) Handles txt_SP_Mail.MouseLeave
        StatusLblReset()

    End Sub

End Class
