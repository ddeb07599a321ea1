Option Explicit On

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The globals that frmMain, frmDataGrid, frmPicture, frmSchema and Register share, and the
''' settings, parsing and licence-record helpers they call.
''' </summary>
Public Module modGeneral

    Public hshAppSettings As New Hashtable
    Public sAppPath As String = Application.StartupPath
    Public sConfigFile As String
    Public sRegFile As String
    Public sProgramName As String
    Public sProgName As String
    Public sVersion As String
    Public sProductURL As String
    Public sWindowTitle As String

    ' Licence record fields, in the order SaveRegInfo writes them.
    Public dtFirstRunDate As Date
    Public sCustomerName As String
    Public sLicenseNumber As String
    Public sMachineID As String
    Public sInitialRegLine As String
    Public sRegistrationID As String
    Public bRegistered As Boolean
    Public nDaysRemain As Integer

    Public bCancelflag As Boolean
    Public sEnteredPWD As String
    Public bPreviewSQL As Boolean

    ' The grid settings a saved query carries.
    Public sQueryFile As String
    Public nDataGridWindowsLeft As Integer
    Public nDataGridWindowsTop As Integer
    Public nDataGridWindowsWidth As Integer
    Public nDataGridWindowsHeight As Integer
    Public sColNames As String
    Public sColumnNames() As String
    Public sColumnAprc(0) As String
    Public sColumnAppearance() As String
    Public nSearchIndex As Integer
    Public nOperatorIndex As Integer
    Public nPageSize As Integer
    Public sImageFlds As String
    Public sImageFields() As String
    Public nColRecTitleFld As Integer
    Public nColToolTipFld As Integer
    Public nAutoFieldColumnNum As Integer
    Public nDefaultImageColumnNum As Integer
    Public bGotoLastRecAutomatically As Boolean
    Public sImagePath As String
    Public sImportPath As String
    ' One entry a grid column; entry 0 is read before any column is clicked.
    Public sAttachmentEXE() As String = Enumerable.Repeat("", 256).ToArray
    Public sAttachmentPath() As String = Enumerable.Repeat("", 256).ToArray
    Public sAttachFlds As String
    Public sAttachmentFields() As String
    Public sMemoFlds As String
    Public sMemoFields() As String
    Public nGridRowHeight As Integer
    Public sNoDupValFlds As String
    Public sNoDupValFields() As String
    Public sAutoCompleteFlds As String
    Public sAutoCompleteFields() As String

    ' Grid state kept between the grid's restarts.
    Public nRow As Integer
    Public lCurrPage As Integer
    Public bRestartGrid As Boolean
    Public bSaveGrid As Boolean
    Public bGoToLastRow As Boolean

    ' The licence record is encrypted with this key; it is the program's own, not a registration ID.
    Private ReadOnly abKey() As Byte = SHA256.Create.ComputeHash(Encoding.UTF8.GetBytes("TrayDB licence record"))
    Private Const REGFIELDS As Integer = 6

    ''' <summary>Splits a line on a delimiter; Nothing gives one empty field.</summary>
    Public Function ParseLine(ByVal oneLine As String, ByVal sDelimiter As String) As String()
        Return Split(oneLine, sDelimiter)
    End Function

    ''' <summary>
    ''' Writes the licence record as one encrypted line: first-run date, program name, version,
    ''' customer, licence and machine ID, joined by a backtick, and keeps the line as sInitialRegLine.
    ''' Fields not yet set take this run's values.
    ''' </summary>
    Public Sub SaveRegInfo()
        If dtFirstRunDate = Nothing Then dtFirstRunDate = Date.Today
        If sMachineID = "" Then sMachineID = sGetMachineID()
        Dim sName As String = If(sProgName, sProgramName)
        Dim sRecord As String = String.Join("`", New String() {dtFirstRunDate.ToString("yyyy-MM-dd"), sName, sVersion, sCustomerName, sLicenseNumber, sMachineID})
        sInitialRegLine = Encrypt(sRecord)
        File.WriteAllText(sRegFile, sInitialRegLine & vbCrLf)
    End Sub

    Private Function Encrypt(ByVal sText As String) As String
        Using aes As Aes = Aes.Create
            aes.Key = abKey
            Using enc As ICryptoTransform = aes.CreateEncryptor
                Dim abText() As Byte = Encoding.UTF8.GetBytes(sText)
                Dim abCipher() As Byte = enc.TransformFinalBlock(abText, 0, abText.Length)
                Return Convert.ToBase64String(aes.IV.Concat(abCipher).ToArray)
            End Using
        End Using
    End Function

    ''' <summary>Gives the licence record back, or Nothing for text that is not one.</summary>
    Public Function Decrypt(ByVal sText As String) As String
        Try
            Dim abAll() As Byte = Convert.FromBase64String(sText)
            Using aes As Aes = Aes.Create
                aes.Key = abKey
                aes.IV = abAll.Take(16).ToArray
                Using dec As ICryptoTransform = aes.CreateDecryptor
                    Dim sRecord As String = Encoding.UTF8.GetString(dec.TransformFinalBlock(abAll, 16, abAll.Length - 16))
                    If ParseLine(sRecord, "`").Length <> REGFIELDS Then Return Nothing
                    Return sRecord
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>A saved query's password, as this user's system protection (DPAPI) keeps it.</summary>
    Public Function sProtectPassword(ByVal sPassword As String) As String
        Return Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(sPassword), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>A saved query's password back; a line saved in clear text is the password as it is.</summary>
    Public Function sUnprotectPassword(ByVal sSaved As String) As String
        Try
            Return Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(sSaved), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception
            Return sSaved
        End Try
    End Function

    ''' <summary>An ID of this machine: its name and, where the system keeps one, its machine-id.</summary>
    Public Function sGetMachineID() As String
        Dim sID As String = Environment.MachineName
        If File.Exists("/etc/machine-id") Then sID &= File.ReadAllText("/etc/machine-id").Trim
        Using md5 As MD5 = MD5.Create
            Return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(sID))).Replace("-", "").Substring(0, 16)
        End Using
    End Function

End Module
