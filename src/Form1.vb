' Imports fixed-length address records from a binary file beside the executable into the MSTJUSHO
' table. Each record is inserted, or updates an existing row matched on JUSHO_CD and YUBIN_NO.
' Loading the form opens the shared Db_Access connection, and closing the form closes it. A button
' click runs Getmaster, which opens a connection only if none exists and then calls SetJusho.
' SetJusho reads every record and deletes the file once all are written, and Getmaster reports any
' exception through dialogCommon.
Partial Public Class Form1

    Public Sub New()
        MyBase.New()

        '
        'この呼び出しは Windows フォーム デザイナで必要です。
        '
        InitializeComponent()

        '
        'InitializeComponent() 呼び出しの後で初期化を追加します。
        '
    End Sub

    Const MY_PROC_NAME As String = "住所マスタの差し替え20100426"

    Const MY_PROC_ID As String = "Jushotoroku"

    Const UPDATA As String = "UPData"

    Const DWDATA As String = "DWData"

    Const JUSHO_FILE As String = "MSTJUSHO.mst"

    Dim RecCnt As Integer

    ''' <summary>
    ''' Disabling the button for the whole run stops a second click from starting an overlapping
    ''' import; the message box appears only when Getmaster returns True.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        RecCnt = 0

        If Getmaster() Then MsgBox("完了")

        Me.Cursor = Cursors.Default
        Button1.Enabled = True
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Db_Access.Dbo_Connect()

        ' リストボックスにテーブルを登録
        With Me.Combo1
            ' The entry is added only when the list is empty, so loading the form again does not
            ' duplicate it; SelectedIndex -1 leaves nothing selected.
            If .Items.Count = 0 Then
                .Items.Clear()
                .Items.Add(New PutTable("住所マスタ", JUSHO_FILE))
            End If
            .SelectedIndex = -1
        End With

        Me.Date1.Value = New GrapeCity.Win.Input.DateTimeEx(Now)
        Date2.Value = New GrapeCity.Win.Input.DateTimeEx(Now)

        '件数
        Me.Label5.Text = "      / " + "329452"

    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Call Db_Access.Dbo_Close()
    End Sub


    ''' <summary>
    ''' Returns the default False when connecting fails or an exception is caught, and True only
    ''' after SetJusho completes.
    ''' </summary>
    Private Function Getmaster() As Boolean

        Dim UflgLocal As Boolean = False

        Try

            ' Lets the wait cursor and the disabled button repaint before the long import blocks
            ' the UI thread.
            System.Windows.Forms.Application.DoEvents()

            ' UflgLocal marks that this call opened the connection, so only that connection is
            ' closed here, on both success and failure.
            If Db_Access.Cn Is Nothing Then
                If Not (Db_Access.Dbo_Connect()) Then
                    Exit Function
                End If
                UflgLocal = True
            End If

            Dim wTableInf As PutTable = CType(Combo1.SelectedItem, PutTable)

            Call SetJusho()

            If UflgLocal Then Call Db_Access.Dbo_Close()
            Getmaster = True

        Catch ex As System.Exception
            Call dialogCommon.errorCatchDialog(ex, MY_PROC_NAME)
            If UflgLocal Then Call Db_Access.Dbo_Close()
        End Try

    End Function

    Private Sub SetJusho()

        Dim wJusho As WUP001_M.ST_JUSHO

        Dim wFile As String
        Dim wHandl As Integer
        Dim wRCnt As Integer
        Dim wFCnt As Integer
        Dim wFCnt_Cd As Integer

        Dim wJusho_CD As String
        Dim wJusho_NM1 As String
        Dim wJusho_NM2 As String
        Dim wEIGHT_SB As Short = 0

        Dim wRs As ADODB.Recordset
        Dim wCmd As ADODB.Command

        Dim wySql As String

        Try

            wFCnt = 0

            ''取込処理
            wHandl = FreeFile()

            wFile = System.Windows.Forms.Application.StartupPath & "\" & JUSHO_FILE

            ' FileLen raises FileNotFoundException for a missing file before any handle is opened,
            ' which is why that catch rethrows without calling FileClose.
            FileLen(wFile)

            FileOpen(wHandl, wFile, OpenMode.Binary)
            Do Until EOF(wHandl)
                wFCnt += 1

                ' The counter is shown against a fixed total, and DoEvents repaints it on each
                ' record.
                Me.Label5.Text = wFCnt.ToString("#####0") + " / 329452"

                System.Windows.Forms.Application.DoEvents()

                ' In Binary mode, FileGet fills the structure from the current position and
                ' advances past it.
                FileGet(wHandl, wJusho)

                ' 郵便マスタ取込 
                ' 郵便マスタ取込 がすでに取り込まれていたら更新
                wySql = "Select * From MSTJUSHO Where JUSHO_CD = ?"
                wySql += " And YUBIN_NO = ? "

                wCmd = New ADODB.Command
                wCmd.ActiveConnection = Db_Access.Cn
                wCmd.CommandText = wySql
                ' The declared size is never below 1, so an empty or Nothing code, turned into ""
                ' by the concatenation, still gets size 1 and value "".
                wCmd.Parameters.Append(wCmd.CreateParameter("JUSHO_CD", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(wJusho.mJUSHO_CD & "")), wJusho.mJUSHO_CD & ""))
                wCmd.Parameters.Append(wCmd.CreateParameter("YUBIN_NO", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(wJusho.mYUBIN_NO & "")), wJusho.mYUBIN_NO & ""))

                wRs = New ADODB.Recordset

                ' A keyset cursor with optimistic locking makes the result updatable, so AddNew
                ' and Update write through it.
                wRs.Open(wCmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

                ' ファイルから項目を抽出しセット
                If wRs.EOF Then
                    ' No matching row means a new one is added with both key columns; otherwise
                    ' the first match is overwritten.
                    wRs.AddNew()
                    wRs.Fields("JUSHO_CD").Value = wJusho.mJUSHO_CD
                    wRs.Fields("YUBIN_NO").Value = IIf(wJusho.mYUBIN_NO Is Nothing, "", wJusho.mYUBIN_NO)
                End If

                ' 郵便マスタ取込と効率番号マスタ取込に共通する項目をセット
                wRs.Fields("JUSHO_CD_OLD").Value = IIf(wJusho.mJUSHO_CD_OLD Is Nothing, "", wJusho.mJUSHO_CD_OLD)
                wRs.Fields("JUSHO_NM1").Value = IIf(wJusho.mJUSHO_NM1 Is Nothing, "", wJusho.mJUSHO_NM1)
                wRs.Fields("JUSHO_NM2").Value = IIf(wJusho.mJUSHO_NM2 Is Nothing, "", wJusho.mJUSHO_NM2)

                wJusho_NM1 = wJusho.mJUSHO_NM1
                wJusho_NM2 = wJusho.mJUSHO_NM2

                ' 郵便マスタ取込と号数マスタ取込に共通する項目をセット
                wRs.Fields("KS_SB").Value = wJusho.mKS_SB
                ' These two fields are copied as read, with no Nothing-to-empty conversion.
                wRs.Fields("KS_YMD").Value = wJusho.mKS_YMD

                ' Each record is committed on its own, so records written before a failure stay in
                ' the table.
                wRs.Update()
                wRs.Close()

            Loop
            FileClose()

            ' Reached only after every record is written; any exception skips the delete, so the
            ' file stays for a rerun, and goes on to Getmaster, which shows it.
            IO.File.Delete(wFile)

        Catch ex As System.IO.FileNotFoundException
            Throw
        Catch ex As System.Exception
            ' Closes the file handle and recordset before rethrowing, so Getmaster can report the
            ' error.
            FileClose(wHandl)
            Call Db_Access.Rs_Close(wRs)
            Throw
        End Try

    End Sub

End Class


''' <summary>
''' Pairs a display name with a file name; ToString returns Table_NM so the combo box shows that
''' name.
''' </summary>
Class PutTable
    Public Table_NM As String
    Public Table_ID As String

    Public Sub New(ByVal nm As String, ByVal id As String)
        Me.Table_NM = nm
        Me.Table_ID = id
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Table_NM
    End Function

End Class
