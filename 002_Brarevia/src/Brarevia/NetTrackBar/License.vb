' Checks and builds 25-character license keys for the track bar control, reading the licensee's
' name, user and key from shared fields or the current user's registry. CreateSoftwareSerial
' hashes the name, plus either the user or a fixed table string, into a 19-character serial.
' CreateSoftwareKey then inserts a trial-type character, the issue day, month and two year digits,
' and a check digit. IsSoftwareKeyValid reverses this: it verifies the check digit, decodes the
' date and trial length, and rebuilds the serial to compare. CheckLicense runs this once per
' process and shows LicenseForm when the key is missing, invalid, expired or a counting trial.
Imports System.Text
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports Resources

Namespace Brarevia.NetTrackBar

Public NotInheritable Class License

#Region "Constants"

    ''' <summary>
    ''' A key is 25 characters: the 19-character hashed serial plus six inserted characters.
    ''' </summary>
    Private Const SOFTWARE_KEY_LENGTH As Integer = 19
    Private Const SOFTWARE_SERIAL_LENGTH As Integer = 25
    Private Const MODULUS As Integer = 10

    ''' <summary>
    ''' Positions in the finished key. CreateSoftwareKey inserts in ascending order, so each
    ''' position is final once written. The month uses the literal index 10.
    ''' </summary>
    Private Const INDEX_SOFTWARE_KEY_EXPIRATION_TYPE As Integer = 2
    Private Const INDEX_SOFTWARE_KEY_EXPIRATION_DAY As Integer = 6
    Private Const INDEX_SOFTWARE_KEY_EXPIRATION_YEAR_1 As Integer = 14
    Private Const INDEX_SOFTWARE_KEY_EXPIRATION_YEAR_2 As Integer = 18
    Private Const INDEX_SOFTWARE_SERIAL_CHECKDIGIT As Integer = 24

#End Region

#Region "Variables"

    ''' <summary>
    ''' Shared by the whole process. CheckLicense sets it only after a run that threw no exception,
    ''' so later calls return at once.
    ''' </summary>
    Private Shared mSoftwareLicenseChecked As Boolean = False
    Private Shared mSoftwareLicenseKey As String = ""
    Private Shared mSoftwareLicenseName As String = ""
    Private Shared mSoftwareLicenseUser As String = ""

#End Region

    ''' <summary>
    ''' The private constructor leaves only the shared members usable.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Enumerations"

    ''' <summary>
    ''' Each value is also the index of the type character in alphabet string 947, so None maps to
    ''' its first character and Days366 to its sixth.
    ''' </summary>
    Private Enum TrialPeriod As Integer
        None = 0
        Days15 = 1
        Days30 = 2
        Days60 = 3
        Days90 = 4
        Days366 = 5
    End Enum

#End Region

#Region " Private Methods "

    ' Create Serial Number
    Private Shared Function CreateSoftwareSerial(ByVal ExpirationType As TrialPeriod) As String
        ' Hashes the licensee data into the serial that CreateSoftwareKey embeds and that
        ' IsSoftwareKeyValid rebuilds for comparison.
        Dim wMD5 As New MD5CryptoServiceProvider
        Dim wEncoding As New UnicodeEncoding
        Dim wResultMD5() As Byte = {}
        Dim wBuffer As String = ""
        Dim wIndex As Integer = 0

        Try
            CreateSoftwareSerial = ""

            ' Source of Software Serial Number
            If StringTable.GetString(627).Length = 0 Then Throw New Exception(StringTable.GetString(660))
            If StringTable.GetString(701).Length = 0 Then Throw New Exception(StringTable.GetString(744))
            ' Name and user must be non-empty or this throws. CheckLicense only validates once all
            ' three fields are non-empty.
            If mSoftwareLicenseName.Length = 0 Then Throw New Exception(StringTable.GetString(785))
            If mSoftwareLicenseUser.Length = 0 Then Throw New Exception(StringTable.GetString(826))

            ' A trial serial hashes the name with a fixed table string instead of the user, so it
            ' does not depend on the user field.
            If ExpirationType = TrialPeriod.None Then
                CreateSoftwareSerial = StringTable.GetString(861) + mSoftwareLicenseName + mSoftwareLicenseUser
            Else
                CreateSoftwareSerial = StringTable.GetString(861) + mSoftwareLicenseName + StringTable.GetString(936)
            End If

            ' Obtain the Bytes array from the original string
            wResultMD5 = wEncoding.GetBytes(CreateSoftwareSerial)

            ' Compute MD5 from the last result
            wResultMD5 = wMD5.ComputeHash(wResultMD5)

            ' Format to Base64
            CreateSoftwareSerial = Convert.ToBase64String(wResultMD5)

            ' Format to Upper
            CreateSoftwareSerial = CreateSoftwareSerial.ToUpper

            ' Cut or complete the MD5
            If CreateSoftwareSerial.Length > SOFTWARE_KEY_LENGTH Then
                ' MD5 always gives 16 bytes, which Base64 turns into 24 characters. Keeping the
                ' first 19 drops the trailing "==" padding.
                CreateSoftwareSerial = CreateSoftwareSerial.Substring(0, SOFTWARE_KEY_LENGTH)
            ElseIf CreateSoftwareSerial.Length < SOFTWARE_KEY_LENGTH Then
                ReDim wResultMD5(0 To SOFTWARE_KEY_LENGTH - CreateSoftwareSerial.Length - 1)
                For wIndex = wResultMD5.GetLowerBound(0) To wResultMD5.GetUpperBound(0)
                    wResultMD5(wIndex) = CByte(Asc("X"))
                Next wIndex
                CreateSoftwareSerial = CreateSoftwareSerial + System.Text.Encoding.ASCII.GetString(wResultMD5)
            End If

            ' Replace characters that are not allowed
            For wIndex = 1 To CreateSoftwareSerial.Length
                ' Mid overwrites exactly one character in place, so the serial stays 19 characters
                ' long while every character ends up in alphabet 947 or becomes string 1018.
                If Not StringTable.GetString(947).Contains(CreateSoftwareSerial.Substring(wIndex - 1, 1)) Then
                    Mid(CreateSoftwareSerial, wIndex, 1) = StringTable.GetString(1018)
                End If
            Next

            ' An exception skips this assignment and leaves the function through Finally, so
            ' callers get the exception, not an empty string.
            wBuffer = CreateSoftwareSerial
        Finally
            If wEncoding IsNot Nothing Then wEncoding = Nothing
            If wMD5 IsNot Nothing Then wMD5 = Nothing
        End Try
        Return wBuffer
    End Function
    ''' <summary>
    ''' Weights character codes 3, 1, 3, … starting from the rightmost character. Example: "AB"
    ''' gives 66*3 + 65*1 = 263, and 263 mod 10 = 3, so the digit is 10 - 3 = 7.
    ''' </summary>
    Private Shared Function SoftwareKey_CalculateCheckDigit(ByVal SerialKey As String) As Integer
        Dim wImpar As Integer = 0
        Dim wPar As Integer = 0
        Dim wSum As Integer = 0
        Dim wModule As Integer = 0
        Dim wIndex As Integer = 0

        SoftwareKey_CalculateCheckDigit = 0
        wImpar = 0
        wPar = 0
        wSum = 0
        wIndex = 0
        wModule = 0

        ' Cada digito de la cadena se multiplica por 3 o por 1
        ' en forma alternativa comenzando de la derecha (primer digito)
        wPar = 3
        wSum = 0
        wImpar = SerialKey.Length
        For wIndex = wImpar To 1 Step -1
            wSum += Asc(SerialKey.Substring(wIndex - 1, 1)) * wPar
            ' Flips the weight between 3 and 1, because 4 - 3 = 1 and 4 - 1 = 3.
            wPar = 4 - wPar
        Next wIndex

        wModule = wSum Mod MODULUS

        If wModule = 0 Then
            Return 0
        Else
            ' The result is always 0 to 9, which callers use as an index into alphabet 947.
            Return MODULUS - wModule
        End If
    End Function
    ''' <summary>
    ''' Undoes CreateSoftwareKey's insertions by dropping indexes 2, 6, 10, 14, 18 and 24, leaving
    ''' the 19-character serial.
    ''' </summary>
    Private Shared Function GetSoftwareSerial(ByVal SoftwareKey As String) As String
        Dim wBuffer As String = ""
        Dim wIndex As Integer = 0

        If SoftwareKey.Length = SOFTWARE_SERIAL_LENGTH Then
            For wIndex = 0 To SoftwareKey.Length - 1
                If Not ((wIndex = 2) Or (wIndex = 6) Or (wIndex = 10) Or (wIndex = 14) Or (wIndex = 18) Or (wIndex = 24)) Then
                    wBuffer += SoftwareKey.Substring(wIndex, 1)
                End If
            Next wIndex
        Else
            ' Keys of any other length come back unchanged, so the serial comparison in
            ' IsSoftwareKeyValid cannot match them.
            wBuffer = SoftwareKey
        End If
        Return wBuffer
    End Function
    Private Shared Function CreateSoftwareKey(ByVal ExpirationType As TrialPeriod) As String
        Dim wSoftwareKey As String = ""
        Dim wSoftwareSerial As String = ""
        Dim wYear As String = ""

        ' Throws if name or user is empty.
        wSoftwareSerial = CreateSoftwareSerial(ExpirationType)

        Select Case ExpirationType
            Case TrialPeriod.None : wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_TYPE, StringTable.GetString(947).Substring(0, 1))
            Case TrialPeriod.Days15 : wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_TYPE, StringTable.GetString(947).Substring(1, 1))
            Case TrialPeriod.Days30 : wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_TYPE, StringTable.GetString(947).Substring(2, 1))
            Case TrialPeriod.Days60 : wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_TYPE, StringTable.GetString(947).Substring(3, 1))
            Case TrialPeriod.Days90 : wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_TYPE, StringTable.GetString(947).Substring(4, 1))
            Case TrialPeriod.Days366 : wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_TYPE, StringTable.GetString(947).Substring(5, 1))
        End Select

        ' The day maps to alphabet index 0 to 30, so string 947 needs at least 31 characters or
        ' Substring throws. The month maps to index 0 to 11. Example: on 7 March the day and month
        ' characters are at indexes 6 and 2.
        wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_DAY, StringTable.GetString(947).Substring(Now.Day - 1, 1))
        wSoftwareSerial = wSoftwareSerial.Insert(10, StringTable.GetString(947).Substring(Now.Month - 1, 1))

        ' Each of the two year characters is picked by one digit of the year. Example: 2024 gives
        ' "24", which selects alphabet indexes 2 and 4.
        wYear = GetStringYear(Now.Year)
        wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_YEAR_1, StringTable.GetString(947).Substring(CInt(Val(wYear.Substring(0, 1))), 1))
        wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_KEY_EXPIRATION_YEAR_2, StringTable.GetString(947).Substring(CInt(Val(wYear.Substring(1, 1))), 1))

        ' The check digit covers all 24 characters built so far and is appended at the end,
        ' position 24.
        wSoftwareSerial = wSoftwareSerial.Insert(INDEX_SOFTWARE_SERIAL_CHECKDIGIT, StringTable.GetString(947).Substring(SoftwareKey_CalculateCheckDigit(wSoftwareSerial), 1))

        Return wSoftwareSerial
    End Function
    ''' <summary>
    ''' Returns True only when the format, check digit and rebuilt serial all match. The ByRef
    ''' outputs receive the trial type, an expired flag and the remaining days.
    ''' </summary>
    Private Shared Function IsSoftwareKeyValid(ByVal SoftwareKey As String, ByRef ExpirationTypeOptional As TrialPeriod, ByRef SingleUsageOptional As Boolean, ByRef DaysOfUsageOptional As Integer) As Boolean
        Dim wExpired As Boolean = False
        Dim wExpirationDate As Date = Nothing
        Dim wDay As Integer = 0
        Dim wMonth As Integer = 0
        Dim wYear As Integer = 0
        Dim wExpirationTypeInt As Integer = CInt(TrialPeriod.None)

        ExpirationTypeOptional = TrialPeriod.None
        SingleUsageOptional = False
        DaysOfUsageOptional = 0

        If SoftwareKey.Length = SOFTWARE_SERIAL_LENGTH Then
            ' Recomputes the check digit over the first 24 characters and compares its alphabet
            ' character with the last character.
            If SoftwareKey.Substring(INDEX_SOFTWARE_SERIAL_CHECKDIGIT, 1) = StringTable.GetString(947).Substring(SoftwareKey_CalculateCheckDigit(SoftwareKey.Substring(0, SoftwareKey.Length - 1)), 1) Then
                Select Case SoftwareKey.Substring(INDEX_SOFTWARE_KEY_EXPIRATION_TYPE, 1)
                    Case StringTable.GetString(947).Substring(0, 1) : wExpirationTypeInt = CInt(TrialPeriod.None)
                    Case StringTable.GetString(947).Substring(1, 1) : wExpirationTypeInt = CInt(TrialPeriod.Days15)
                    Case StringTable.GetString(947).Substring(2, 1) : wExpirationTypeInt = CInt(TrialPeriod.Days30)
                    Case StringTable.GetString(947).Substring(3, 1) : wExpirationTypeInt = CInt(TrialPeriod.Days60)
                    Case StringTable.GetString(947).Substring(4, 1) : wExpirationTypeInt = CInt(TrialPeriod.Days90)
                    Case StringTable.GetString(947).Substring(5, 1) : wExpirationTypeInt = CInt(TrialPeriod.Days366)
                    ' A type character outside the first six alphabet characters jumps to the
                    ' shared False return.
                    Case Else : GoTo ErrorDeFormato
                End Select

                ' IndexOf returns -1 for a character missing from the alphabet, which gives 0 here
                ' and fails the range tests below.
                wDay = StringTable.GetString(947).IndexOf(SoftwareKey.Substring(INDEX_SOFTWARE_KEY_EXPIRATION_DAY, 1)) + 1
                wMonth = StringTable.GetString(947).IndexOf(SoftwareKey.Substring(10, 1)) + 1
                ' Joins the two alphabet indexes as text and adds 2000. Example: indexes 2 and 4
                ' give "24", which becomes 2024.
                wYear = GetIntegerYear(CStr(StringTable.GetString(947).IndexOf(SoftwareKey.Substring(INDEX_SOFTWARE_KEY_EXPIRATION_YEAR_1, 1))) & CStr(StringTable.GetString(947).IndexOf(SoftwareKey.Substring(INDEX_SOFTWARE_KEY_EXPIRATION_YEAR_2, 1))))

                If (wDay >= 1 And wDay <= 31) Then
                    If (wMonth >= 1 And wMonth <= 12) Then
                        ' DateSerial rolls an out-of-month day forward, so a decoded 31 April
                        ' becomes 1 May instead of failing.
                        wExpirationDate = DateSerial(wYear, wMonth, wDay)

                        Select Case wExpirationTypeInt
                            Case CInt(TrialPeriod.Days15)
                                ' Counts days from the issue date to now. Example: a Days15 key
                                ' issued 10 days ago leaves 5. Day 15 itself leaves 0 and is not
                                ' yet expired.
                                DaysOfUsageOptional = CInt(DateDiff(DateInterval.Day, wExpirationDate, Now))
                                If DaysOfUsageOptional > 15 Then
                                    wExpired = True
                                Else
                                    DaysOfUsageOptional = 15 - DaysOfUsageOptional
                                End If

                            Case CInt(TrialPeriod.Days30)
                                DaysOfUsageOptional = CInt(DateDiff(DateInterval.Day, wExpirationDate, Now))
                                If DaysOfUsageOptional > 30 Then
                                    wExpired = True
                                Else
                                    DaysOfUsageOptional = 30 - DaysOfUsageOptional
                                End If

                            Case CInt(TrialPeriod.Days60)
                                DaysOfUsageOptional = CInt(DateDiff(DateInterval.Day, wExpirationDate, Now))
                                If DaysOfUsageOptional > 60 Then
                                    wExpired = True
                                Else
                                    DaysOfUsageOptional = 60 - DaysOfUsageOptional
                                End If

                            Case CInt(TrialPeriod.Days90)
                                DaysOfUsageOptional = CInt(DateDiff(DateInterval.Day, wExpirationDate, Now))
                                If DaysOfUsageOptional > 90 Then
                                    wExpired = True
                                Else
                                    DaysOfUsageOptional = 90 - DaysOfUsageOptional
                                End If

                            Case CInt(TrialPeriod.Days366)
                                DaysOfUsageOptional = CInt(DateDiff(DateInterval.Day, wExpirationDate, Now))
                                If DaysOfUsageOptional > 366 Then
                                    wExpired = True
                                Else
                                    DaysOfUsageOptional = 366 - DaysOfUsageOptional
                                End If

                            Case Else
                                ' A key with no trial period never expires and reports -1 days.
                                DaysOfUsageOptional = -1
                                wExpired = False
                        End Select

                        ' Rebuilds the serial from the current name and user, so a key checks out
                        ' only for the licensee data it was made from.
                        If CreateSoftwareSerial(CType(wExpirationTypeInt, TrialPeriod)) = GetSoftwareSerial(SoftwareKey) Then
                            ExpirationTypeOptional = CType(wExpirationTypeInt, TrialPeriod)
                            ' SingleUsageOptional receives the expired flag.
                            SingleUsageOptional = wExpired
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        End If
' Reached by the GoTo above and by every failed format check.
ErrorDeFormato:
        Return False
    End Function
    Private Shared Function GetIntegerYear(ByVal pStringYear As String) As Integer
        ' Val reads the leading number, so "24" gives 2024 and an empty string gives 2000.
        Return CInt(Val(pStringYear) + 2000)
    End Function
    Private Shared Function GetStringYear(ByVal IntegerYear As Integer) As String
        ' Keeps the last two digits. Example: 2024 gives "24", while 2005 gives "5", which then
        ' gets string 1021 as a prefix so CreateSoftwareKey can read two characters.
        Dim wBuffer As String = (IntegerYear Mod 100).ToString()

        If wBuffer.Length = 1 Then
            wBuffer = StringTable.GetString(1021) + wBuffer
        End If

        Return wBuffer
    End Function

#End Region

#Region "Internal Methods"

    ' Check Serial Number / Number of days
    Friend Shared Sub CheckLicense()
        ' Validates the shared license once per process and tells the user about its state through
        ' LicenseForm.
        Dim wExpirationTypeOptional As TrialPeriod = Nothing
        Dim wDaysOfUsage As Integer = 0
        Dim wMsg As String = ""
        Dim wRegistroRoot As RegistryKey = Nothing
        Dim wLicense As LicenseForm = Nothing
        Dim wLicense_Close As DialogResult
        Dim wSoftwareLicenseChecked_SingleUsage As Boolean = False

        Try
            If mSoftwareLicenseChecked Then Return

            ' The registry is read only when all three fields are empty. If a caller has set any
            ' of them, missing ones are not filled from the registry.
            If mSoftwareLicenseName.Length = 0 And mSoftwareLicenseUser.Length = 0 And mSoftwareLicenseKey.Length = 0 Then
                wRegistroRoot = Registry.CurrentUser.OpenSubKey(StringTable.GetString(1024), False)
                If wRegistroRoot IsNot Nothing Then
                    mSoftwareLicenseName = wRegistroRoot.GetValue(StringTable.GetString(1085), "").ToString()
                    mSoftwareLicenseUser = wRegistroRoot.GetValue(StringTable.GetString(1108), "").ToString()
                    mSoftwareLicenseKey = wRegistroRoot.GetValue(StringTable.GetString(1131), "").ToString()
                End If
            End If

            ' Any missing field shows the same message as an invalid key.
            If mSoftwareLicenseName.Length = 0 Or mSoftwareLicenseUser.Length = 0 Or mSoftwareLicenseKey.Length = 0 Then
                wLicense = New LicenseForm
                wLicense.lblSerial.Text = StringTable.GetString(1152)
                wLicense_Close = wLicense.ShowDialog
            Else

                If IsSoftwareKeyValid(mSoftwareLicenseKey, wExpirationTypeOptional, wSoftwareLicenseChecked_SingleUsage, wDaysOfUsage) Then
                    ' The key is valid, but its trial period has passed.
                    If wSoftwareLicenseChecked_SingleUsage Then
                        wLicense = New LicenseForm
                        wLicense.lblSerial.Text = StringTable.GetString(1211)
                        wLicense_Close = wLicense.ShowDialog
                    Else
                        ' Only 15, 30, 60 and 90 day trials show the remaining days. Unlimited and
                        ' Days366 keys pass silently.
                        If wExpirationTypeOptional <> TrialPeriod.None And wExpirationTypeOptional <> TrialPeriod.Days366 Then
                            wLicense = New LicenseForm
                            wLicense.lblSerial.Text = StringTable.GetString(1254) & wDaysOfUsage.ToString & StringTable.GetString(1311)
                            wLicense_Close = wLicense.ShowDialog
                        End If
                    End If
                Else
                    wLicense = New LicenseForm
                    wLicense.lblSerial.Text = StringTable.GetString(1152)
                    wLicense.ShowDialog()
                End If
            End If

            ' Set no matter which dialog was shown or how it closed, so the check does not repeat
            ' in this process.
            mSoftwareLicenseChecked = True
        Finally
            ' Closes the registry key even when validation throws.
            If wRegistroRoot IsNot Nothing Then
                wRegistroRoot.Close()
                wRegistroRoot = Nothing
            End If
            wLicense = Nothing
        End Try
    End Sub
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Plain setters. Values only take effect if set before the first completed CheckLicense,
    ''' because the checked flag is never reset.
    ''' </summary>
    Public Shared Property LicenseKey() As String
        Get
            Return mSoftwareLicenseKey
        End Get
        Set(ByVal value As String)
            mSoftwareLicenseKey = value
        End Set
    End Property
    Public Shared Property LicenseName() As String
        Get
            Return mSoftwareLicenseName
        End Get
        Set(ByVal value As String)
            mSoftwareLicenseName = value
        End Set
    End Property
    Public Shared Property LicenseUser() As String
        Get
            Return mSoftwareLicenseUser
        End Get
        Set(ByVal value As String)
            mSoftwareLicenseUser = value
        End Set
    End Property
#End Region

End Class

End Namespace
