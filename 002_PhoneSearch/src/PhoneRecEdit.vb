''' <summary>
''' 全項目入力: every M01_Phone column of one record as a name/value grid. 更新 writes the record through
''' ClassPhone with update stamps, journals 修正前/修正後 rows to M20_MainJournal as PhoneDetail does, sets
''' ResultMode "Update" and closes. 戻る closes with ResultMode "". TargetCode is the record key.
''' </summary>
Public Class PhoneRecEdit

    Public ResultMode As String = ""
    Public TargetCode As String = ""
    Private R_UserCode As String = ""
    Private PhoneRec As DevClassLib.ClassPhone.Type_Phone

    Public Sub New(recordKey As String, userCode As String)
        InitializeComponent()
        TargetCode = recordKey
        R_UserCode = If(userCode = "", System.Environment.UserName, userCode)
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim cCommon As New DevClassLib.ClassCommon
        cCommon.All_load(Me, Nothing, "", "100", "", "", 0, 0, 0, 0, 0, 0, "")
        If Top = -1 And Left = -1 Then CenterToScreen()

        ' The rows follow ClassPhone's record (its M01_ fields, M01_Yobi as yobi0..yobi49); values
        ' go in and out through GetFieldData/SetFieldData.
        Dim cPhone As New DevClassLib.ClassPhone
        cPhone.KeyD_Phone.M01_RecordKey = TargetCode
        If cPhone.PhoneGetRows(2) <> "OK" Then
            BtnUpdate.Enabled = False
            Exit Sub
        End If
        PhoneRec = cPhone.Get_Back_Phone(0)
        For Each f As System.Reflection.FieldInfo In GetType(DevClassLib.ClassPhone.Type_Phone).GetFields()
            If f.Name = "M01_Yobi" Then
                For i As Integer = 0 To DevClassLib.ClassPhone.Yobi_su
                    GridRec.Rows.Add("yobi" & i, cPhone.GetFieldData("yobi" & i, PhoneRec))
                Next
            ElseIf f.Name.StartsWith("M01_") Then
                Dim r As Integer = GridRec.Rows.Add(f.Name.Substring(4), cPhone.GetFieldData(f.Name.Substring(4), PhoneRec))
                ' The key and the update stamps are set by the save itself.
                GridRec.Rows(r).ReadOnly = Array.IndexOf({"RecordKey", "UpdateDate", "UpdateId", "UpdateTerminal"}, f.Name.Substring(4)) >= 0
            End If
        Next
    End Sub

    Private Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click
        GridRec.EndEdit()
        Dim cPhone As New DevClassLib.ClassPhone
        Dim cMain As New DevClassLib.ClassMainJournal
        Dim recSet As New ADODB.Recordset
        Dim newRec As New DevClassLib.ClassPhone.Type_Phone
        Dim jnl(1) As DevClassLib.ClassMainJournal.Type_PhoneMainJournal
        Try
            cPhone.PhoneCopy(PhoneRec, newRec)
            For Each row As DataGridViewRow In GridRec.Rows
                cPhone.SetFieldData(row.Cells(0).Value, newRec, Convert.ToString(row.Cells(1).Value))
            Next
            ' As in PhoneDetail, the after image is taken before the update stamps are set.
            cMain.PhoneClear(jnl(0))
            cMain.PhoneClear(jnl(1))
            cMain.PhoneCopy(PhoneRec, jnl(0))
            cMain.PhoneCopy(newRec, jnl(1))

            If cPhone.PhoneUpdate_Open(TargetCode, recSet) <> "OK" Then
                MessageBox.Show("レコードが存在しません。" & vbCrLf & "レコードキー：" & TargetCode, "更新", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            newRec.M01_UpdateDate = Format(Now, "yyyy/MM/dd HH:mm:ss")
            newRec.M01_UpdateId = R_UserCode
            newRec.M01_UpdateTerminal = Net.Dns.GetHostName
            cPhone.PhoneUpdate(newRec, recSet)
            ResultMode = "Update"

            Dim w_Today As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
            Dim kbn() As String = {"修正前", "修正後"}
            For k As Integer = 0 To 1
                jnl(k).M20_JnlRecordKey = cMain.GetNewRecordKey()
                jnl(k).M20_DataKbn = kbn(k)
                jnl(k).M20_AddDate = w_Today
                jnl(k).M20_AddId = R_UserCode
                jnl(k).M20_AddTerminal = Net.Dns.GetHostName
                cMain.PhoneInsert(jnl(k))
            Next
        Catch ex As Exception
            MessageBox.Show("データ保存中にエラーが発生しました。" & vbCrLf & "レコードキー：" & TargetCode & vbCrLf _
                            & ex.Message, "更新", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Me.Close()
    End Sub

    Private Sub BtnBack_Click(sender As Object, e As EventArgs) Handles BtnBack.Click
        Me.Close()
    End Sub

    Private Sub Me_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim cCommon As New DevClassLib.ClassCommon
        cCommon.All_UNload(Me, "Close", "", "", 0, 0, 0, 0, 0, 0, "")
        If cPhoneRecEdit Is Me Then cPhoneRecEdit = Nothing
    End Sub

End Class
