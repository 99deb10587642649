' Builds and validates 25-character license keys, and shows a dialog when the stored license is
' missing, invalid, expired or time-limited. A key is an MD5 digest of the licensee data, cut down
' to the letters A to F and zeros. Six marker letters are inserted at fixed positions for the
' term, the issue day, the issue month, two year digits and a trailing check digit. CheckLicense
' is the entry point: when all three shared name, user and key fields are blank it fills them from
' the current user's registry, then UnlockLicenseKey parses the markers and compares the rest with
' a digest that createCryptKey builds again from those same shared fields. The shared fields must
' therefore hold the licensee data before the check runs.
Option Explicit On 
Option Strict On
Imports Microsoft.Win32
Imports System.Text

Namespace Brarevia.NetPrint
<System.ComponentModel.Description("License class holds licenses informations data.")> Public NotInheritable Class License

    ''' <summary>
    ''' Each term's ordinal picks the marker letter at key index 2, so Unlicensed maps to the first
    ''' mask letter and Term366Days to the sixth; renumbering the values changes every key.
    ''' </summary>
    Private Enum LicenseStatus
        Unlicensed = 0
        Term15Days = 1
        Term30Days = 2
        Term60Days = 3
        Term90Days = 4
        Term366Days = 5
    End Enum
    ''' <summary>
    ''' Length of the digest part before any markers are inserted; adding the six markers gives
    ''' mintKeyLength.
    ''' </summary>
    Private Const mintKeyLengthCrypt As Integer = 19
    ''' <summary>
    ''' Index of the check-digit marker, which is the last character of a full key.
    ''' </summary>
    Private Const mintgroupLengthCrypt As Integer = 24
    Private Const mintKeyLength As Integer = 25
    Private Const mintgroupLength As Integer = 6
    ''' <summary>
    ''' Serves both as the index of the month marker and as the modulus of the check digit.
    ''' </summary>
    Private Const mint5Group As Integer = 10
    Private Const mint1Group As Integer = 2
    ''' <summary>
    ''' Index of the first year-digit marker.
    ''' </summary>
    Private Const mint2Group As Integer = 14
    ''' <summary>
    ''' Index of the second year-digit marker.
    ''' </summary>
    Private Const mint4Group As Integer = 18
    ''' <summary>
    ''' Six-letter alphabet. A marker value n is written as the letter at index n, and any digest
    ''' character outside it becomes 0.
    ''' </summary>
    Private Const m_bDateValidMask As String = "ABCDEF"

    ''' <summary>
    ''' Set once a check has finished, so later CheckLicense calls in the same process return at
    ''' once.
    ''' </summary>
    Private Shared mbeval As Boolean = False
    ''' <summary>
    ''' Licensee data shared by all callers. createCryptKey hashes the name and user, so they must
    ''' be set or loaded before any key can validate.
    ''' </summary>
    Private Shared mstrLicenseKey As String = ""
    Private Shared mstrLicenseName As String = ""
    Private Shared mstrLicenseUser As String = ""
    Private Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Returns the 19-character digest part of a key for the current shared name and user.
    ''' </summary>
    Private Shared Function createCryptKey(ByVal pLicencedPeriod As LicenseStatus) As String
        Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim sha1 As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
        Dim bytes() As Byte = New Byte() {}
        Dim strKey As String = ""
        Dim lIndex As Integer = 0
        Try
            createCryptKey = ""
            If ("LicenseKey".Length = 0) Then Throw New Exception("LicenseKey不能為空")
            If ("LicenseName".Length = 0) Then Throw New Exception("LicenseName不能為空")
            If (mstrLicenseName.Length = 0) Then Throw New Exception("公司名稱未定")
            If (mstrLicenseUser.Length = 0) Then Throw New Exception("授權的MAIL未定")
            ' Unlicensed keys tie the digest to the user. Every term key uses a fixed suffix
            ' instead, so it depends only on the company name.
            If (pLicencedPeriod = LicenseStatus.Unlicensed) Then
                strKey = "BrareVia" & mstrLicenseName & mstrLicenseUser

            Else
                strKey = "BrareVia" & mstrLicenseName & "AllPartEval"

            End If
            ' The UTF-16 bytes of the text are hashed with MD5. The 16-byte hash encodes to 24
            ' Base64 characters, which are upper-cased and then cut to 19.
            bytes = sha1.GetBytes(strKey)
            bytes = md5.ComputeHash(bytes)
            strKey = Convert.ToBase64String(bytes)
            strKey = strKey.ToUpper()

            If strKey.Length > mintKeyLengthCrypt Then
                strKey = strKey.Substring(0, mintKeyLengthCrypt)
            ElseIf strKey.Length < mintKeyLengthCrypt Then
                ' Pads with 'X' (byte 88) up to 19 characters.
                ReDim bytes(mintKeyLengthCrypt - strKey.Length - 1)
                For lIndex = bytes.GetLowerBound(0) To bytes.GetUpperBound(0)
                    bytes(lIndex) = 88
                Next
                strKey = strKey & System.Text.Encoding.ASCII.GetString(bytes)
            End If
            ' Keeps only A to F and turns every other character, digits and other letters alike,
            ' into 0, so a digest holds only these seven symbols.
            For lIndex = 1 To strKey.Length
                If Not m_bDateValidMask.Contains(strKey.Substring(lIndex - 1, 1)) Then
                    Mid(strKey, lIndex, 1) = "0"
                End If
            Next
            createCryptKey = strKey
        Finally
            If Not sha1 Is Nothing Then
                sha1 = Nothing
            End If
            If Not md5 Is Nothing Then
                md5 = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Adds up character codes from the right with weights alternating 3 and 1, then returns the
    ''' digit that brings the sum to a multiple of 10, in the range 0 to 9. For "AB": B is 66×3=198,
    ''' A is 65×1=65, the sum is 263, 263 mod 10 is 3, and the result is 10−3=7.
    ''' </summary>
    Private Shared Function getCheckDigit(ByVal prodKey As String) As Integer
        Dim iKeyChr As Integer = 0
        Dim iCRC As Integer = 0
        Dim iWeight As Integer = 0
        Dim I As Integer = 0
        Dim iResult As Integer = 0
        iWeight = 3
        iCRC = 0
        iKeyChr = prodKey.Length
        For I = iKeyChr To 1 Step -1
            iCRC = iCRC + Asc(prodKey.Substring(I - 1, 1)) * iWeight
            ' Switches the weight between 3 and 1.
            iWeight = 4 - iWeight
        Next

        iResult = iCRC Mod mint5Group
        If iResult = 0 Then
            getCheckDigit = 0
        Else
            getCheckDigit = mint5Group - iResult
        End If
    End Function
    ''' <summary>
    ''' Strips the six marker positions from a 25-character key so the rest can be compared with
    ''' createCryptKey output. A key of any other length comes back unchanged.
    ''' </summary>
    Private Shared Function getKeyExtack(ByVal prodKey As String) As String
        Dim strKey As String = ""
        Dim lIndex As Integer = 0
        If prodKey.Length = mintKeyLength Then
            For lIndex = 0 To (prodKey.Length - 1)
                ' Indices 2, 6, 10, 14, 18 and 24 are exactly where createLicenseKey inserts its
                ' markers.
                If Not ((lIndex = 2) Or (lIndex = 6) Or (lIndex = mint5Group) Or (lIndex = mint2Group) Or (lIndex = mint4Group) Or (lIndex = mintgroupLengthCrypt)) Then
                    strKey = strKey & prodKey.Substring(lIndex, 1)
                End If
            Next
        Else
            strKey = prodKey
        End If
        getKeyExtack = strKey

    End Function
    ''' <summary>
    ''' Builds a full key from the digest by inserting markers in rising index order. Each insert
    ''' therefore leaves the earlier markers in place, and the final indices match those that
    ''' getKeyExtack removes.
    ''' </summary>
    Private Shared Function createLicenseKey(ByVal pLicencedPeriod As LicenseStatus) As String
        Dim strCryptKey As String = ""
        Dim strKeyGRA As String = ""
        strCryptKey = createCryptKey(pLicencedPeriod)
        Select Case pLicencedPeriod
            Case LicenseStatus.Unlicensed
                strCryptKey = strCryptKey.Insert(2, m_bDateValidMask.Substring(0, 1))
            Case LicenseStatus.Term15Days
                strCryptKey = strCryptKey.Insert(2, m_bDateValidMask.Substring(1, 1))
            Case LicenseStatus.Term30Days
                strCryptKey = strCryptKey.Insert(2, m_bDateValidMask.Substring(2, 1))
            Case LicenseStatus.Term60Days
                strCryptKey = strCryptKey.Insert(2, m_bDateValidMask.Substring(3, 1))
            Case LicenseStatus.Term90Days
                strCryptKey = strCryptKey.Insert(2, m_bDateValidMask.Substring(4, 1))
            Case LicenseStatus.Term366Days
                strCryptKey = strCryptKey.Insert(2, m_bDateValidMask.Substring(5, 1))
        End Select
        ' Issue day and month are stored as the mask letter at index value−1, and are read back
        ' with IndexOf+1.
        strCryptKey = strCryptKey.Insert(6, m_bDateValidMask.Substring(Now.Day - 1, 1))
        strCryptKey = strCryptKey.Insert(mint5Group, m_bDateValidMask.Substring(Now.Month - 1, 1))
        ' Each of the two year digits selects a mask letter; a year ending in 3 gives "03", which
        ' selects the letters A and D.
        strKeyGRA = createGRAKey(Now.Year)
        strCryptKey = strCryptKey.Insert(mint2Group, m_bDateValidMask.Substring(CInt(Val(strKeyGRA.Substring(0, 1))), 1))
        strCryptKey = strCryptKey.Insert(mint4Group, m_bDateValidMask.Substring(CInt(Val(strKeyGRA.Substring(1, 1))), 1))
        ' The check digit covers the 24 characters built so far and is appended last, as the 25th.
        strCryptKey = strCryptKey.Insert(mintgroupLengthCrypt, m_bDateValidMask.Substring(getCheckDigit(strCryptKey), 1))
        createLicenseKey = strCryptKey

    End Function
    ''' <summary>
    ''' Parses and verifies a key, returning True only when length, check digit, term marker, date
    ''' markers and digest all agree. The period and expiry outputs are written only on success;
    ''' iRemainingDays is already computed before the digest comparison.
    ''' </summary>
    Private Shared Function UnlockLicenseKey(ByVal prodKey As String, ByRef enumLicencedPeriodEnum As LicenseStatus, ByRef bexpired As Boolean, ByRef iRemainingDays As Integer) As Boolean
        Dim lDateSet As Date = Nothing
        Dim lDay As Integer = 0
        Dim lMonth As Integer = 0
        Dim lYear As Integer = 0
        Dim enumTLicencedPeriodEnum As LicenseStatus = LicenseStatus.Unlicensed
        Dim bexpiredTmp As Boolean = False
        UnlockLicenseKey = False
        enumLicencedPeriodEnum = LicenseStatus.Unlicensed
        bexpired = False
        iRemainingDays = 0
        If prodKey.Length = mintKeyLength Then
            ' Recomputes the check digit over the first 24 characters and compares it with the
            ' marker letter at index 24.
            If prodKey.Substring(mintgroupLengthCrypt, 1) = m_bDateValidMask.Substring(getCheckDigit(prodKey.Substring(0, prodKey.Length - 1)), 1) Then
                Select Case prodKey.Substring(2, 1)
                    Case m_bDateValidMask.Substring(0, 1)
                        enumTLicencedPeriodEnum = LicenseStatus.Unlicensed
                    Case m_bDateValidMask.Substring(1, 1)
                        enumTLicencedPeriodEnum = LicenseStatus.Term15Days
                    Case m_bDateValidMask.Substring(2, 1)
                        enumTLicencedPeriodEnum = LicenseStatus.Term30Days
                    Case m_bDateValidMask.Substring(3, 1)
                        enumTLicencedPeriodEnum = LicenseStatus.Term60Days
                    Case m_bDateValidMask.Substring(4, 1)
                        enumTLicencedPeriodEnum = LicenseStatus.Term90Days
                    Case m_bDateValidMask.Substring(5, 1)
                        enumTLicencedPeriodEnum = LicenseStatus.Term366Days
                    ' An unknown term letter leaves the function, which returns False.
                    Case Else
                        Exit Function
                End Select
                ' IndexOf gives −1 for a letter outside the mask, so the day or month becomes 0
                ' and the range checks below reject it.
                lDay = m_bDateValidMask.IndexOf(prodKey.Substring(6, 1)) + 1
                lMonth = m_bDateValidMask.IndexOf(prodKey.Substring(mint5Group, 1)) + 1
                ' The year markers are joined as two digits; letters A and D give the text "03",
                ' which GCYear offsets by 2000.
                lYear = GCYear(CStr(m_bDateValidMask.IndexOf(prodKey.Substring(mint2Group, 1))) & CStr(m_bDateValidMask.IndexOf(prodKey.Substring(mint4Group, 1))))
                If Not ((lDay >= 1) And (lDay <= 31)) Then Exit Function
                If Not ((lMonth >= 1) And (lMonth <= 12)) Then Exit Function
                lDateSet = DateSerial(lYear, lMonth, lDay)
                Select Case enumTLicencedPeriodEnum
                    Case LicenseStatus.Term15Days
                        ' Counts the days elapsed since the encoded issue date. A term expires
                        ' only when more days than its length have passed; otherwise the output
                        ' holds the days left, so 12 days into a 30-day term gives 18.
                        iRemainingDays = CInt(DateDiff(DateInterval.Day, lDateSet, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                        If iRemainingDays > 15 Then
                            bexpiredTmp = True
                        Else
                            iRemainingDays = 15 - iRemainingDays
                        End If
                    Case LicenseStatus.Term30Days
                        iRemainingDays = CInt(DateDiff(DateInterval.Day, lDateSet, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                        If iRemainingDays > 30 Then
                            bexpiredTmp = True
                        Else
                            iRemainingDays = 30 - iRemainingDays
                        End If
                    Case LicenseStatus.Term60Days
                        iRemainingDays = CInt(DateDiff(DateInterval.Day, lDateSet, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                        If iRemainingDays > 60 Then
                            bexpiredTmp = True
                        Else
                            iRemainingDays = 60 - iRemainingDays
                        End If
                    Case LicenseStatus.Term90Days
                        iRemainingDays = CInt(DateDiff(DateInterval.Day, lDateSet, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                        If iRemainingDays > 90 Then
                            bexpiredTmp = True
                        Else
                            iRemainingDays = 90 - iRemainingDays
                        End If
                    Case LicenseStatus.Term366Days
                        iRemainingDays = CInt(DateDiff(DateInterval.Day, lDateSet, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
                        If iRemainingDays > 366 Then
                            bexpiredTmp = True
                        Else
                            iRemainingDays = 366 - iRemainingDays
                        End If
                    ' Unlicensed keys report −1 days and never expire.
                    Case Else
                        iRemainingDays = -1
                        bexpiredTmp = False
                End Select
                ' Rebuilds the digest for the decoded term from the current shared name and user,
                ' so a key validates only for the licensee data it was made for.
                If createCryptKey(enumTLicencedPeriodEnum) = getKeyExtack(prodKey) Then
                    enumLicencedPeriodEnum = enumTLicencedPeriodEnum
                    bexpired = bexpiredTmp
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Turns the two-digit year text into a full year by adding 2000; Val reads text without a
    ''' leading number as 0.
    ''' </summary>
    Private Shared Function GCYear(ByVal dblYear As String) As Integer
        Return CInt(Val(dblYear) + 2000)
    End Function
    ''' <summary>
    ''' Gives the last two digits of a year, zero-padded, which GCYear turns back into a full year
    ''' for years 2000 to 2099.
    ''' </summary>
    Private Shared Function createGRAKey(ByVal lYear As Integer) As String
        createGRAKey = (lYear Mod 100).ToString
        If createGRAKey.Length = 1 Then
            createGRAKey = "0" & createGRAKey
        End If
    End Function

    ''' <summary>
    ''' Plain shared storage. Setting a property validates nothing, and CheckLicense reads the
    ''' backing fields directly.
    ''' </summary>
    <System.ComponentModel.Description("Gets/Sets the license key for the product")> Public Shared Property LicenseKey() As String
        Set(ByVal value As String)
            mstrLicenseKey = value
        End Set
        Get
            Return mstrLicenseKey
        End Get
    End Property
    <System.ComponentModel.Description("Gets/Sets the license company name for the product")> Public Shared Property LicenseName() As String
        Set(ByVal value As String)
            mstrLicenseName = value

        End Set
        Get
            Return mstrLicenseName
        End Get
    End Property

    <System.ComponentModel.Description("Gets/Sets the license user name (usually and email address) for the product")> Public Shared Property LicenseUser() As String
        Set(ByVal value As String)
            mstrLicenseUser = value
        End Set
        Get
            Return mstrLicenseUser
        End Get
    End Property

    ''' <summary>
    ''' Runs the license check once per process. It shows the about dialog modally for every outcome
    ''' except a valid, unexpired key whose period is Unlicensed or Term366Days.
    ''' </summary>
    Friend Shared Sub CheckLicense()
        Dim bexpired As Boolean
        Dim pLicencedPeriodEnum As LicenseStatus
        Dim pForm As AppDialogs.AboutDialog
        Dim iRemainingDays As Integer
        Dim pReg As Microsoft.Win32.RegistryKey = Nothing
        pForm = Nothing
        pLicencedPeriodEnum = LicenseStatus.Unlicensed
        bexpired = False
        iRemainingDays = 0
        Try
            If mbeval Then
                Exit Sub
            End If

            ' Registry values are read only when all three fields are empty, so values set through
            ' the properties take precedence even if only some are set.
            If (mstrLicenseName.Length = 0 And mstrLicenseUser.Length = 0 And mstrLicenseKey.Length = 0) Then
                pReg = Registry.CurrentUser.OpenSubKey("Software\BrareVia\Licenses\NetVBPrint", False)
                If (Not pReg Is Nothing) Then
                    mstrLicenseName = pReg.GetValue("CompanyName", "").ToString
                    mstrLicenseUser = pReg.GetValue("EMail", "").ToString
                    mstrLicenseKey = pReg.GetValue("LicenseKey", "").ToString
                End If
            End If
            ' Any field still empty means there is no usable license, and the key is not parsed at
            ' all.
            If (mstrLicenseName.Length = 0 Or mstrLicenseUser.Length = 0 Or mstrLicenseKey.Length = 0) Then
                pForm = New AppDialogs.AboutDialog
                pForm.LabMessage.Text = "VBPrint assemblies demolicenza. Contact to BrareVia: mail@vendor.example"
                Dim result As System.Windows.Forms.DialogResult = pForm.ShowDialog()
            ElseIf UnlockLicenseKey(mstrLicenseKey, pLicencedPeriodEnum, bexpired, iRemainingDays) Then
                If bexpired Then
                    pForm = New AppDialogs.AboutDialog
                    pForm.LabMessage.Text = "VBPrint assemblies demolicenza scaduta. Contact to BrareVia: mail@vendor.example"
                    Dim result As System.Windows.Forms.DialogResult = pForm.ShowDialog()
                Else
                    Select Case pLicencedPeriodEnum
                        Case LicenseStatus.Unlicensed
                        ' These two periods show no dialog; every other valid term reports its
                        ' remaining days.
                        Case LicenseStatus.Term366Days
                        Case Else
                            pForm = New AppDialogs.AboutDialog
                            pForm.LabMessage.Text = "VBPrint assemblies demolicenza scaduta " & iRemainingDays.ToString() & " giorni. Contact to BrareVia: mail@vendor.example"
                            Dim result As System.Windows.Forms.DialogResult = pForm.ShowDialog()
                    End Select
                End If
            Else
                ' Reached when the key failed the length, check-digit, marker or digest
                ' comparison.
                pForm = New AppDialogs.AboutDialog
                pForm.LabMessage.Text = "VBPrint assemblies demolicenza. Contact to BrareVia: mail@vendor.example"
                Dim result As System.Windows.Forms.DialogResult = pForm.ShowDialog()
            End If
            ' Reached only when no exception escaped, so a check that threw runs again on the next
            ' call.
            mbeval = True
        Finally
            ' The registry key is closed whether or not the check completed.
            If Not pReg Is Nothing Then
                pReg.Close()
                pReg = Nothing
            End If
            pForm = Nothing
        End Try
    End Sub


End Class
End Namespace
