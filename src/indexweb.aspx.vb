Imports ADODB 'adoconn.open需要
Imports Scripting
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.IO
Imports System.Security.Cryptography
Imports System.Web.SessionState
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web.UI
Imports System.Web

''' <summary>
''' Login page of the student information platform. On every request it runs a registration check,
''' resets the per-user session keys, builds the SQL Server connection string from a text file and
''' fills the user list. It then handles staff login against JWGL_LOG and student lookup against HU
''' or LJS.
''' </summary>
Public Class indexweb
    Inherits System.Web.UI.Page
   
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Init runs on every request, postbacks included, so the session keys below are reset before
    ''' any click handler reads them; handlers that need a value, such as Button4_Click, set it
    ''' again themselves. MY_CHECKnew runs first and outside the Try, so a failed registration check
    ''' redirects before any database work.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用
        '不要使用代码编辑器修改它。
        InitializeComponent()
        MY_CHECKnew()
        Label15.Text = "目前在线人数：" & Application("visitor_num") & "  人"
        Label16.Text = Session("MY_COUN_ID")
        Session("qs_kim_coun") = 0
        Session("HU_JXTX") = ""
        Session("pisf_DATE") = ""
        Session("MY_PISF_no") = ""
        Session("jwgl_log_user") = ""
        Session("HU_LOAD_NAME") = ""
        Session("BZN_NAME_TEACHER") = ""
        Session("recno") = 0
        Session("currentpage") = 0
        Session("nejl") = "初三"
        Session("pbjl") = "(1)"
        Session("csl") = "第一学期"
        Session("kim") = ""
        Session("kgw") = "中段"
        Session("PBX_XRY") = ""
        Session("my_sql") = ""
        Session("MY_hu_sql") = ""
        Session("PBX_XRY1") = ""
        Session("nejpbj1") = ""
        Session("cs1") = ""
        Session("HU_LOAD_NAME1") = ""
        Session("MY_PISF_no1") = ""
        Session("HU_ADDEDIT") = True
        Session("jwgl_log_tf") = True
        Session(" myselectdate") = 0
        ADOCONNERRCHAR = ""
        
        ' Label14 starts hidden on each request; Button2_Click and Button5_Click hide it again.
        Label14.Visible = False
        ' Order matters: mysql_pageload must fill connid before LOCA_JWGL_LOG opens the connection
        ' through MYCONN. Any exception from either, such as an unreachable server, sends the user
        ' to the connection error page.
        Try
            mysql_pageload()
            VFPvsSQL = True
            Call LOCA_JWGL_LOG()
        Catch ex As Exception 'adoconn.open Exception对象
            Response.Redirect("ADOCONNERR.ASPX")
        End Try

    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Site folder with its trailing backslash, found by cutting the 10 characters of "INDEX.ASPX"
    ''' off the mapped path; each loader and each registration check recomputes it.
    ''' </summary>
    Private MY_FILEPATH As String
    Private TIME_I As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Staff login; TextBox2_TextChanged runs the same routine, so a postback with a changed
        ' password also tries to log in.
        Call loca_log()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Clears the password box and hides the message label without touching the database.
        TextBox2.Text = ""
        Label14.Visible = False
    End Sub

    Private Sub mysql_pageload()
        ' Example: if INDEX.ASPX maps to D:\web\INDEX.ASPX (17 characters), Mid keeps the first 7,
        ' giving D:\web\.
        Dim I As Integer = Len(Server.MapPath("INDEX.ASPX"))
        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, I - 10)
        Dim TMPFIL As Short
        ' The five slots are cleared so a short file leaves the missing settings blank instead of
        ' carrying earlier values.
        For I = 1 To 5
            inbuf(I) = ""
        Next
        ' Without sqlserver.txt, connid is not touched here.
        If Dir(MY_FILEPATH + "sqlserver.txt") <> "" Then
            TMPFIL = FreeFile()
            FileOpen(TMPFIL, MY_FILEPATH + "sqlserver.txt", OpenMode.Input)
            I = 1
            Do Until EOF(TMPFIL)
                inbuf(I) = LineInput(TMPFIL)
                I = I + 1
            Loop
            FileClose(TMPFIL)
            RDOSERVER = Trim(inbuf(1))
            MY_SERVERDATA = Trim(inbuf(2))
            UID = Trim(inbuf(3))
            PWD = Trim(inbuf(4))
            ' Val turns the port text into a number; a missing or non-numeric fifth line gives 0.
            RDOSERVER_TG = Val(Trim(inbuf(5)))
            ' The server name goes both into Server and into the Address pair "server,port" used
            ' with the TCP network library DBMSSOCN.
            connid = "UID=" + UID + ";PWD=" + PWD + ";Database=" + MY_SERVERDATA + ";Server=" + RDOSERVER + ";Driver={SQL Server};DSN=;WSID=;APP=;Network=DBMSSOCN;Address=" + RDOSERVER + "," + RDOSERVER_TG + ";Provider='sqloledb'"
        End If
    End Sub

    ''' <summary>
    ''' Fills the user drop-down with every name in JWGL_LOG and takes the school name from the
    ''' first SCHOOLNAME row for the page title. One connection serves both queries and is closed at
    ''' the end.
    ''' </summary>
    Private Sub LOCA_JWGL_LOG()
        Dim reckim As New ADODB.Recordset
        ' Session("my_sql") keeps the text of the last query the page ran.
        Session("my_sql") = "SELECT * FROM JWGL_LOG"

        ' Cleared first because this runs on every request, so the list is rebuilt rather than
        ' appended to.
        DropDownList1.Items.Clear()
        Call MYCONN()
        reckim.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)

        Do While Not reckim.EOF
            DropDownList1.Items.Add(Trim(reckim.Fields("用户名").Value))
            reckim.MoveNext()
        Loop
        reckim.Close()
        Session("my_sql") = "SELECT * FROM SCHOOLNAME "

        reckim.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
        ' With an empty SCHOOLNAME table, SCHOOL_NAME keeps whatever value it already had.
        If Not reckim.EOF Then
            SCHOOL_NAME = Trim(reckim.Fields("学校名称").Value)
        End If
        reckim.Close()
        adoconn.Close()
        Label1.Text = SCHOOL_NAME + "学生信息平台登陆"
    End Sub
    ''' <summary>
    ''' Alternative connection setup for a FoxPro database container. The first line of
    ''' VFPserver.txt is a folder prefix joined straight to jwgl31.dbc, so it must end with a path
    ''' separator.
    ''' </summary>
    Private Sub VFP_pageload()
        Dim I As Integer = Len(Server.MapPath("INDEX.ASPX"))
        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, I - 10)
        Dim TMPFIL As Short
        Dim MY_SERVER As String
        If Dir(MY_FILEPATH + "VFPserver.txt") <> "" Then
            TMPFIL = FreeFile()
            FileOpen(TMPFIL, MY_FILEPATH + "VFPserver.txt", OpenMode.Input)
            If Not EOF(TMPFIL) Then
                MY_SERVER = Trim(LineInput(TMPFIL))
            End If
            FileClose(TMPFIL)
            connid = "Driver={Microsoft Visual FoxPro Driver};UID=;PWD=;SourceDB=" + MY_SERVER + "jwgl31.dbc;SourceType=DBC;Exclusive=No;BackgroundFetch=Yes;Collate=Machine;Null=Yes;Deleted=Yes;Provider =MSDataShape"
        End If
    End Sub
    ''' <summary>
    ''' Wraps MYCONNADO so any failure to open adoconn redirects to the connection error page
    ''' instead of raising an exception. Callers then use adoconn and close it themselves.
    ''' </summary>
    Private Sub MYCONN()
        Try
            Call MYCONNADO()
        Catch ex As Exception 'adoconn.open Exception对象
            Response.Redirect("ADOCONNERR.ASPX")
        End Try
    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
       
        ' On a match loca_log redirects and ends the request; otherwise it writes the alert and
        ' the page is rendered again.
        Call loca_log()
    End Sub

    ''' <summary>
    ''' Student lookup. The name and number go into the session before the query, because Page_Init
    ''' clears them on every request and the target pages read them from there. A radio value other
    ''' than the two listed does nothing.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim reckim As New ADODB.Recordset
        Dim MSG As String
        Session("HU_LOAD_NAME") = Trim(TextBox1.Text)
        Session("MY_PISF_no") = Trim(TextBox8.Text)
        Select Case RadioButtonList1.SelectedValue
            Case "在校生"
                ' Single quotes are doubled inside the SQL literal, so O'Neil becomes O''Neil.
                ' Only records whose 学籍变动 is blank, 入 or 复 count as a match.
                Session("my_sql") = "SELECT * FROM HU WHERE 学号='" & Replace(Session("MY_PISF_no"), "'", "''") & "' AND (学籍变动= '' OR 学籍变动='入' OR 学籍变动='复') AND 姓名='" & Replace(Trim(Session("HU_LOAD_NAME")), "'", "''") & "'"
                Call MYCONN()
                reckim.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
                If Not reckim.EOF Then
                    reckim.Close()
                    adoconn.Close()
                    ' Recordset and connection are closed before Redirect, since Redirect ends the
                    ' request and later lines would not run.
                    Response.Redirect("LISTDATAHU2.ASPX")
                Else
                    reckim.Close()
                    adoconn.Close()
                    MSG = Trim("提示: 姓名 " + Session("HU_LOAD_NAME")) + "  学号 " + Session("MY_PISF_no") + "  学生不存在,请重新输入"
                    ' The message contains user input, so it passes through JsStringText before
                    ' going inside the quoted alert string.
                    Response.Write("<script> alert('" + JsStringText(MSG) + "') </script>")
                End If
            Case "毕业生"
                ' Same check as the 在校生 branch, but against the LJS table and with a different
                ' target page.
                Session("my_sql") = "SELECT * FROM LJS WHERE 学号='" & Replace(Session("MY_PISF_no"), "'", "''") & "' AND (学籍变动= '' OR 学籍变动='入' OR 学籍变动='复') AND 姓名='" & Replace(Trim(Session("HU_LOAD_NAME")), "'", "''") & "'"
                Call MYCONN()
                reckim.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
                If Not reckim.EOF Then
                    reckim.Close()
                    adoconn.Close()
                    Response.Redirect("LISTDATALJSNEW3.ASPX")
                Else
                    reckim.Close()
                    adoconn.Close()
                    MSG = Trim("提示: 姓名 " + Session("HU_LOAD_NAME")) + "  学号 " + Session("MY_PISF_no") + "  学生不存在,请重新输入"
                    Response.Write("<script> alert('" + JsStringText(MSG) + "') </script>")
                End If
        End Select
    End Sub

    Private Function JsStringText(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder()
        If s Is Nothing Then Return ""
        For Each c As Char In s
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                ' AscW gives the UTF-16 code unit, so a character outside the basic plane becomes
                ' two escapes, one per surrogate, which JavaScript joins back.
                sb.Append("\u" & AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Clears the student fields and their session copies.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Session("HU_LOAD_NAME") = ""
        Session("MY_PISF_no") = ""
        TextBox8.Text = ""
        TextBox1.Text = ""
        Label14.Visible = False
    End Sub

    ''' <summary>
    ''' Calls the ANSI Windows API into an 80-character buffer of spaces and returns it uppercased;
    ''' when the call returns 0, the function returns Nothing.
    ''' </summary>
    Private Function getwindowsdir() As String
        Dim windows As String
        Const MAX_PATH As Integer = 80
        windows = Space(80)
        If GetWindowsDirectory(windows, MAX_PATH) > 0 Then
            getwindowsdir = UCase(windows)
        End If
    End Function

    Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpbuffer As String, ByVal nsize As Integer) As Integer
    ''' <summary>
    ''' Registration check run from Page_Init. If 注册码.JWGL exists in the site folder, its last line
    ''' must match a number computed from the serial of the site's drive. If it does not exist, a
    ''' counter kept in the DES-encrypted WINVFP.DLL rises by one per call. The user goes to
    ''' JWGLERR1.ASPX once the counter reaches 95 or when that file is missing.
    ''' </summary>
    Public Sub MY_CHECKnew()
        Dim DISK_SERIAL As String
        Dim TMP As Short
        Dim MY_RND1, MY_RND2, MY_RND3, MY_RND4 As Integer

        Dim WINTMP As Short
        Dim windows, windllpath, encryptdllpath, WINTMPstr As String
        Dim numSrc As Short

        Dim fso As New Scripting.FileSystemObject
        getval = fso.GetDrive("C").SerialNumber()
        ' The second lookup overwrites the first, so the serial compared below is that of the
        ' drive holding the site, taken from the first letter of the mapped path.
        getval = fso.GetDrive(Mid(Server.MapPath("INDEX.ASPX"), 1, 1)).SerialNumber()
        Dim I As Integer = Len(Server.MapPath("INDEX.ASPX"))


        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, I - 10)
        If Dir(MY_FILEPATH + "注册码.JWGL") = "" Then
            '当文件不存在时产生随机数
            Rnd(-233)
            MY_RND1 = Int((99999 - 10000 + 1) * Rnd() + 10000)
            MY_RND2 = Int((99999 - 10000 + 1) * Rnd() + 10000)
            MY_RND3 = Int((99999 - 10000 + 1) * Rnd() + 10000)
            MY_RND4 = Int((99999 - 10000 + 1) * Rnd() + 10000)

            encryptdllpath = MY_FILEPATH + "WINVFP.DLL"
            windllpath = MY_FILEPATH + "WINVFPDATA.DLL"

            If Dir(encryptdllpath) <> "" Then
                ' The counter file is decrypted to a plain copy beside it, read, rewritten and
                ' encrypted back, then the plain copy is deleted. Only the encrypted file remains
                ' between requests.
                DecryptFile(encryptdllpath, windllpath, "CHANGEME")
                WINTMP = FreeFile()
                FileOpen(WINTMP, windllpath, OpenMode.Input)
                ' Only the last line is kept; PrintLine below writes exactly one.
                Do Until EOF(WINTMP)
                    WINTMPstr = LineInput(WINTMP)
                Loop
                FileClose(WINTMP)
                ' The counter sits at characters 6 and 7, right after the five-digit prefix.
                ' Example: with MY_RND3 = 12345, counter 12 and MY_RND4 = 67890, the line written
                ' below is 123451367890, and the next read takes 13 from positions 6 and 7.
                numSrc = Val(Mid(WINTMPstr, 6, 2))
                If numSrc >= 95 Then
                    Response.Redirect("JWGLERR1.ASPX")
                End If
                ' Str puts a leading space before a positive number, so each part is trimmed
                ' before joining.
                windows = Trim(Str(MY_RND3)) + Trim(Str(numSrc + 1)) + Trim(Str(MY_RND4))
                FileOpen(WINTMP, windllpath, OpenMode.Output)
                PrintLine(WINTMP, windows)
                FileClose(WINTMP)
                EncryptFile(windllpath, encryptdllpath, "CHANGEME")
                File.Delete(windllpath)

            Else
                ' With neither a registration file nor a counter file, the check fails outright.
                Response.Redirect("JWGLERR1.ASPX")
            End If

        Else
            TMP = FreeFile()
            FileOpen(TMP, MY_FILEPATH + "注册码.JWGL", OpenMode.Input)

            Do Until EOF(TMP)
                DISK_SERIAL = LineInput(TMP)
            Loop
            FileClose(TMP)
            ' Example: a serial of 2034778 gives Int(100 / 4) + 89 = 114, so the file's last line
            ' must read 114.
            If Int((getval - 2034678) / 4) + 89 <> Val(DISK_SERIAL) Then
                Response.Redirect("JWGLERR1.ASPX")
            End If
        End If
    End Sub
   
    ''' <summary>
    ''' Reads the whole input into one byte array and writes it through a DES encryptor into the
    ''' output, which is created or overwritten. Closing the CryptoStream writes the final padded
    ''' block, so it is closed before the file stream. The key text serves as both key and IV, so it
    ''' must be exactly 8 ASCII characters or setting Key throws.
    ''' </summary>
    Public Sub EncryptFile(ByVal sInputFilename As String, ByVal sOutputFilename As String, ByVal sKey As String)
        Dim fsInput As FileStream = New FileStream(sInputFilename, FileMode.Open, FileAccess.Read)
        Dim fsEncrypted As FileStream = New FileStream(sOutputFilename, FileMode.Create, FileAccess.Write)
        Dim DES As DESCryptoServiceProvider = New DESCryptoServiceProvider()
        DES.Key = System.Text.Encoding.ASCII.GetBytes(sKey)
        DES.IV = System.Text.Encoding.ASCII.GetBytes(sKey)
        Dim desencrypt As ICryptoTransform = DES.CreateEncryptor()
        Dim cryptostream As CryptoStream = New CryptoStream(fsEncrypted, desencrypt, CryptoStreamMode.Write)
        Dim bytearrayinput(fsInput.Length - 1) As Byte
        fsInput.Read(bytearrayinput, 0, bytearrayinput.Length)
        cryptostream.Write(bytearrayinput, 0, bytearrayinput.Length)
        cryptostream.Close()
        fsEncrypted.Close()
        fsInput.Close()
    End Sub

    ''' <summary>
    ''' Inverse of EncryptFile, with the same key rules. The decrypted bytes are read as text in the
    ''' system default code page and written to the output as text, so the encrypted content must be
    ''' text.
    ''' </summary>
    Public Sub DecryptFile(ByVal sInputFilename As String, ByVal sOutputFilename As String, ByVal sKey As String)
        Dim DES As DESCryptoServiceProvider = New DESCryptoServiceProvider()
        DES.Key = System.Text.Encoding.ASCII.GetBytes(sKey)
        DES.IV = System.Text.Encoding.ASCII.GetBytes(sKey)

        Dim fsread As FileStream = New FileStream(sInputFilename, FileMode.Open, FileAccess.Read)
        Dim desdecrypt As ICryptoTransform = DES.CreateDecryptor()
        Dim cryptostreamDecr As CryptoStream = New CryptoStream(fsread, desdecrypt, CryptoStreamMode.Read)
        Dim sw As StreamWriter = New StreamWriter(sOutputFilename)
        sw.Write(New StreamReader(cryptostreamDecr, System.Text.Encoding.Default).ReadToEnd())
        sw.Flush()
        sw.Close()
        fsread.Close()
    End Sub


    ''' <summary>
    ''' Staff login. It looks up the chosen user with the hashed password. On a match it stores the
    ''' user's permission and name, sets a session flag for each subject in KIM and goes to
    ''' MYMAIN.aspx. Without a match it shows an alert and stays on the page.
    ''' </summary>
    Public Sub loca_log()
        ' Errors do not stop the routine, so failures are caught by checking the recordset state
        ' after each Open.
        On Error Resume Next
        Dim reckim As New ADODB.Recordset
        Dim MSG As String

        ' JWGL_LOG keeps the password's hash, which has no quote in it.
        Session("my_sql") = "SELECT * FROM JWGL_LOG where 用户名='" + Replace(Trim(DropDownList1.SelectedValue), "'", "''") + "' and 密码='" + PasswordHash(Trim(DropDownList1.SelectedValue), Trim(TextBox2.Text)) + "'"
        Call MYCONN()
        reckim.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified)
        ' A query that fails to open goes to the error page, as a failed connection does (Exit Sub, for
        ' a redirect under On Error Resume Next does not end the request on Mono).
        If reckim.State = ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
        If Not reckim.EOF Then
            ' Other pages read the permission and user name from these session keys.
            Session("jwgl_log_tf") = reckim.Fields("使用权限").Value
            Session("jwgl_log_user") = reckim.Fields("用户名").Value

            Session("my_sql") = ""
            reckim.Close()
            Session("my_sql") = "SELECT * FROM KIM"
            reckim.Open(Session("my_sql"), adoconn, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
            If reckim.State = ObjectStateEnum.adStateClosed Then Response.Redirect("ADOCONNERR.ASPX") : Exit Sub
            Do While Not reckim.EOF
                ' Each trimmed subject name becomes its own session key holding True; for example,
                ' a 科目 of "语文 " sets Session("语文").
                Session(Trim(reckim.Fields("科目").Value)) = True
                reckim.MoveNext()
            Loop
            reckim.Close()
            adoconn.Close()
            Response.Redirect("MYMAIN.aspx", True) 'true指的是当前页结束
        Else
            MSG = "提示: 用户密码不正确,请重新输入"
            ' The message is fixed text, so it goes into the alert without escaping.
            Response.Write("<script> alert('" + MSG + "') </script>")
            reckim.Close()
            adoconn.Close()
        End If
    End Sub


    ''' <summary>
    ''' Same login done through ADO.NET OleDb instead of ADODB. The password enters the query as
    ''' typed, with quotes doubled. On a match, the first row's permission and user name are stored
    ''' before redirecting.
    ''' </summary>
    Public Sub adonet_loca()
        Session("my_sql") = "SELECT * FROM JWGL_LOG where 用户名='" + Replace(Trim(DropDownList1.SelectedValue), "'", "''") + "' and 密码='" + Replace(Trim(TextBox2.Text), "'", "''") + "'"
        Dim cn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim ds As DataSet
        Dim MSG As String


        cn = New OleDbConnection(connid)
        cmd = New OleDbCommand(Session("my_sql"), cn)

        cmd.CommandType = CommandType.Text

        cn.Open()

        ' The adapter names its first result table "Table"; the mapping renames it so the lookup
        ' below can use "qs".
        da.TableMappings.Add("Table", "qs")
        da.SelectCommand = cmd
        ds = New DataSet("qs")
        da.Fill(ds)
        cn.Close()

        If ds.Tables("qs").Rows.Count = 0 Then
            '弹出消息窗
            MSG = "提示: 用户密码不正确,请重新输入"
            Response.Write("<script> alert('" + MSG + "') </script>")
        Else
            Session("jwgl_log_tf") = ds.Tables("qs").Rows(0)("使用权限")
            Session("jwgl_log_user") = ds.Tables("qs").Rows(0)("用户名")
            Response.Redirect("MYMAIN.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Other form of the registration check. When 注册码.JWGL is missing, it keeps two plain files in
    ''' the Windows folder and creates them when neither exists. It requires the data file's last
    ''' line to be 1 and redirects once the counter reaches 41.
    ''' </summary>
    Private Sub MY_CHECK()

        Dim DISK_SERIAL As String
        Dim TMP, WINTMP, numSrc, DLLTMP As Short
        Dim MY_RND0, MY_RND1, MY_RND2, MY_RND3 As Integer

        Dim windows, windllpath, encryptdllpath, WINTMPstr As String

        Dim fso As New Scripting.FileSystemObject
        getval = fso.GetDrive("C").SerialNumber()
        getval = fso.GetDrive(Mid(Server.MapPath("INDEX.ASPX"), 1, 1)).SerialNumber()
        Dim I As Integer = Len(Server.MapPath("INDEX.ASPX"))


        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, I - 10)
        If Dir(MY_FILEPATH + "注册码.JWGL") = "" Then
            '当文件不存在时产生随机数
            Rnd(-233)
            MY_RND1 = Int((99999 - 10000 + 1) * Rnd() + 10000)
            MY_RND2 = Int((99999 - 10000 + 1) * Rnd() + 10000)
            MY_RND3 = Int((99999 - 10000 + 1) * Rnd() + 10000)

            windows = getwindowsdir()
            ' The trimmed buffer loses its last character before the subfolder is appended.
            windllpath = Microsoft.VisualBasic.Left(Trim(windows), Microsoft.VisualBasic.Len(Trim(windows)) - 1) + "\SYSTEM\WINVFP.DLL"
            encryptdllpath = Microsoft.VisualBasic.Left(Trim(windows), Microsoft.VisualBasic.Len(Trim(windows)) - 1) + "\WINVFPDATA.DLL"
            If Dir(windllpath) = "" And Dir(encryptdllpath) = "" Then
                windows = Trim(Str(MY_RND0)) + "11" + Trim(Str(MY_RND3))
                WINTMP = FreeFile()
                '打开windows目录下的WINVFP.DLL  加写模式
                FileOpen(WINTMP, windllpath, OpenMode.Append)
                PrintLine(WINTMP, windows)
                FileClose(WINTMP)

                DLLTMP = FreeFile()
                FileOpen(DLLTMP, encryptdllpath, OpenMode.Append)
                PrintLine(DLLTMP, 1)
                FileClose(DLLTMP)

            Else
                If Dir(encryptdllpath) <> "" Then
                    WINTMP = FreeFile()
                    '打开windows目录下的WINVFPdata.DLL
                    FileOpen(WINTMP, encryptdllpath, OpenMode.Input)
                    Do Until EOF(WINTMP)
                        WINTMPstr = LineInput(WINTMP)
                    Loop
                    FileClose(WINTMP)
                    ' Any last line other than 1 fails the check.
                    If Not (Val(WINTMPstr) = 1) Then
                        Response.Redirect("JWGLERR1.ASPX", True)
                    End If
                End If
                If Dir(windllpath) <> "" Then
                    WINTMP = FreeFile()
                    '打开windows目录下的WINVFP.DLL
                    FileOpen(WINTMP, windllpath, OpenMode.Input)
                    Do Until EOF(WINTMP)
                        windows = LineInput(WINTMP)
                    Loop
                    FileClose(WINTMP)

                    ' As in MY_CHECKnew, the counter is read from characters 6 and 7 of the last
                    ' line.
                    numSrc = Val(Mid(windows, 6, 2))
                    If numSrc >= 41 Then
                        Response.Redirect("JWGLERR1.ASPX", True)
                    End If
                    windows = Trim(Str(MY_RND0)) + Trim(Str(numSrc + 1)) + Trim(Str(MY_RND3))
                    FileOpen(WINTMP, windllpath, OpenMode.Output)
                    PrintLine(WINTMP, windows)
                    FileClose(WINTMP)
                Else
                    Response.Redirect("JWGLERR1.ASPX", True)
                End If
            End If
        Else
            TMP = FreeFile()
            FileOpen(TMP, MY_FILEPATH + "注册码.JWGL", OpenMode.Input)

            Do Until EOF(TMP)
                DISK_SERIAL = LineInput(TMP)
            Loop
            FileClose(TMP)
            If Int((getval - 2034678) / 4) + 89 <> Val(DISK_SERIAL) Then
                Response.Redirect("JWGLERR1.ASPX", True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds an Access connection string for DATA\jwgl40.Mdb under the site folder. Like
    ''' VFP_pageload, it does so only when VFPserver.txt exists and otherwise leaves connid
    ''' unchanged.
    ''' </summary>
    Private Sub ACC_pageload()
        Dim I As Integer = Len(Server.MapPath("INDEX.ASPX"))
        MY_FILEPATH = Mid(Server.MapPath("INDEX.ASPX"), 1, I - 10)
        Dim TMPFIL As Short
        Dim MY_SERVER As String
        If Dir(MY_FILEPATH + "VFPserver.txt") <> "" Then
            TMPFIL = FreeFile()
            FileOpen(TMPFIL, MY_FILEPATH + "VFPserver.txt", OpenMode.Input)
            If Not EOF(TMPFIL) Then
                MY_SERVER = Trim(LineInput(TMPFIL))
            End If
            FileClose(TMPFIL)
            connid = "Driver={Microsoft Access Driver (*.mdb)};UID=;PWD=YOUR_PASSWORD;DBQ=" + MY_FILEPATH + "\DATA\jwgl40.Mdb;FIL=MS Access;UserCommitSync=Yes;Provider=MSDataShape"
        End If

    End Sub

End Class
