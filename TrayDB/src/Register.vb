Option Strict On
Option Explicit On 
Imports System.IO


Public Class Register
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On load, a registered copy hides the how-to and register buttons and shows sInitialRegLine
    ''' in the registration box. An unregistered copy shows the days remaining in the title and puts
    ''' the same line in the evaluation ID box for the user to copy.
    ''' </summary>
    Private Sub frmRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With ToolTip
            .SetToolTip(txtRID, " Enter your registration number here ")
            .SetToolTip(btnHowTo, " Instructions on how to register ")
            .SetToolTip(btnRegister, " Click to register ")
            .SetToolTip(btnQuit, " Quit ")
        End With

        If bRegistered Then
            btnHowTo.Visible = False
            btnRegister.Visible = False
            Me.Text = sProgramName & " Has Been Registered"
            txtRID.Text = sInitialRegLine
        Else
            btnHowTo.Visible = True
            btnRegister.Visible = True
            Me.Text = "[" & sProgramName & " " & sVersion & "]  Evaluation days remain: " & nDaysRemain.ToString
            txtEvaluationID.Text = sInitialRegLine
        End If
    End Sub

    ''' <summary>
    ''' Quit sets bCancelflag True so the caller can tell the form was dismissed without
    ''' registering.
    ''' </summary>
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        bCancelflag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' bCancelflag is cleared and the form closes even when DecryptRegInfo rejected the input, so
    ''' only bRegistered shows whether registration succeeded.
    ''' </summary>
    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        DecryptRegInfo()
        bCancelflag = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns the typed registration ID into shared registration state. It decrypts the ID, splits
    ''' it on backticks, copies six fields into shared variables, saves them with SaveRegInfo, then
    ''' marks the registration file read-only.
    ''' </summary>
    Private Sub DecryptRegInfo()
        Dim sRegCode As String
        Dim arrRegFields() As String
        Dim fiRegFile As FileInfo

        If txtRID.Text = "" Then
            MessageBox.Show("Missing Registration ID", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        sRegCode = Decrypt(txtRID.Text)
        ' A Nothing result from Decrypt is treated as an invalid ID, and no shared state is
        ' changed.
        If sRegCode Is Nothing Then
            MessageBox.Show("Invalid registration ID", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub

        Else
            ' The decrypted text needs at least six backtick-separated fields in this order:
            ' first-run date, program name, version, customer name, license number, machine ID.
            ' Fewer fields throw on indexing, and a first field CDate cannot parse throws before
            ' anything is assigned.
            arrRegFields = ParseLine(sRegCode, "`")

            dtFirstRunDate = CDate(arrRegFields(0))
            sProgName = arrRegFields(1)
            sVersion = arrRegFields(2)
            sCustomerName = arrRegFields(3)
            sLicenseNumber = arrRegFields(4)
            sMachineID = arrRegFields(5)

            SaveRegInfo()
            sRegistrationID = txtRID.Text

            bRegistered = True

            MessageBox.Show("Thank you for registering " & sProgramName, "REGISTRATION SUCCESSFUL", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' The read-only flag is combined with Or, so the file's other attributes are kept.
            fiRegFile = New FileInfo(sRegFile)
            fiRegFile.Attributes = fiRegFile.Attributes Or FileAttributes.ReadOnly
        End If
    End Sub

    ''' <summary>
    ''' The instructions tell the user to send the ID shown in txtEvaluationID, which the load
    ''' handler fills only for unregistered copies.
    ''' </summary>
    Private Sub btnHowTo_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHowTo.Click
        Dim sIns As String

        sIns = "The registered version can be purchased from:" + vbCrLf & _
                sProductURL & vbCrLf & vbCrLf & _
                "You will be sent a Registration ID to permanently" & vbCrLf & _
                "activate your software and remove the nag screen." & vbCrLf & vbCrLf & _
                "You MUST include the Evaluation ID, your name, " & vbCrLf & _
                "mailing address, and e-mail address." & vbCrLf & vbCrLf & _
                "The best way to send the evaluation ID is to copy " & vbCrLf & _
                "and paste it directly into your e-mail." & vbCrLf & vbCrLf & _
                "If you prefer to order by mail, then copy and " & vbCrLf & _
                "paste the evaluation ID into NotePad, print," & vbCrLf & _
                "and mail it to:" & vbCrLf & vbCrLf & _
                "Contoso Ltd." & vbCrLf & _
                "100 Example Street" & vbCrLf & _
                "Springfield, ST 00000" & vbCrLf
        MessageBox.Show(sIns, "How To Register " & sProgramName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Class
