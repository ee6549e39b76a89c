' Checks whether two configured URLs can be reached, and sends a key to registration service
' objects to register it, deregister it or validate it for this machine. Each key function reads
' the first non-empty processor ID over WMI and falls back to a fixed digit string if none is
' found. It wraps that ID and its other arguments in single quotes, passes them with the current
' OLE Automation date to a service object, and disposes that object in a Finally block. GateCheck
' also screens the key for listed substrings and recomputes the service's answer locally from the
' processor ID before accepting it. KeyCheck and DeactCheck turn numeric result codes into a
' Boolean and show a message box for known failure codes, while Validate returns a status string.
' The functions share no state, so they can be called in any order.
Imports System.Net
Imports System.Management

Module Mod_Reg
    ''' <summary>
    ''' Returns True only when a request to the InternetCheckUrl setting yields a response. Any
    ''' exception from creating the request or getting the response gives False, including the
    ''' WebException that GetResponse raises for an HTTP error status. The Uri is built before the
    ''' Try, so a malformed setting raises UriFormatException to the caller instead of returning
    ''' False.
    ''' </summary>
    Public Function InternetCheck() As Boolean

        Dim myUri As New Uri(My.Settings.InternetCheckUrl)
        Dim myWebRequest As WebRequest = Nothing
        Dim myWebResponse As WebResponse = Nothing
        Try
            myWebRequest = WebRequest.Create(myUri)
            myWebResponse = myWebRequest.GetResponse()
            ' Closing the response releases the connection. Only reaching this line counts as
            ' success, and the body is never read.
            myWebResponse.Close()
            Return True
        Catch myException As Exception
            Return False
        Finally
            ' Clearing the locals only drops references; nothing is closed or disposed here.
            myUri = Nothing
            myWebRequest = Nothing
            myWebResponse = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Runs the same probe as InternetCheck against the ServiceCheckUrl setting, with the same
    ''' rules: only a response without an exception returns True, and a malformed setting throws
    ''' before the Try.
    ''' </summary>
    Public Function ServiceCheck() As Boolean

        Dim myUri As New Uri(My.Settings.ServiceCheckUrl)
        Dim myWebRequest As WebRequest = Nothing
        Dim myWebResponse As WebResponse = Nothing
        Try
            myWebRequest = WebRequest.Create(myUri)
            myWebResponse = myWebRequest.GetResponse()
            myWebResponse.Close()
            Return True
        Catch myException As Exception
            Return False
        Finally
            myUri = Nothing
            myWebRequest = Nothing
            myWebResponse = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the key passes the substring screen, the gatekeeper call succeeds
    ''' with a result other than '0', and that result equals a value this function derives from the
    ''' processor ID.
    ''' </summary>
    Public Function GateCheck(ByVal LicenseKey As String) As Boolean

        Dim MyRef01 As String = "'" & Chr(60) & Chr(40) & Chr(41) & Chr(62) & "'"
        Dim MyRef02 As String = ""
        ' The current time as an OLE Automation date, a Double counting days with the time as a
        ' fraction. It is formatted with the current culture and wrapped in single quotes, like
        ' every argument sent to a service.
        Dim MyRef03 As String = "'" & Date.Now.ToOADate.ToString() & "'"
        Dim MyRef04 As String = ""
        Dim MyRef05 As String = ""
        Dim MyRef06 As Boolean = False
        Dim MyRef07 As Boolean = False
        Dim MyRef08 As Boolean = False

        ' Lowercasing first makes the substring screen below case-insensitive, so 'SELECT' is
        ' caught by the 'select' test.
        LicenseKey = LicenseKey.ToLower

        ' Each test only sets the flag, so every test runs and a single match is enough. The tests
        ' match anywhere in the key, so a key containing 'set' or 'use' inside a longer run of
        ' letters is also rejected.
        If InStr(LicenseKey, ",") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "'") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "-" & "-") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "/") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "%") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "*") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "database") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "table") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "select") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "distinct") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "insert") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "update") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "delete") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "join") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "union") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "create") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "reference") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "check") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "index") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "drop") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "alter") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "set") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "replace") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "declare") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "exec") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "procedure") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "use") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "truncate") > 0 Then MyRef06 = True
        If InStr(LicenseKey, "schema") > 0 Then MyRef06 = True

        ' A flagged key returns before any WMI query runs or any service object is created, so
        ' nothing needs disposing on this path.
        If MyRef06 = True Then Return (False)

        ' Created outside the inner Try so that the Finally below can always dispose it.
        Dim MyObj As New Reg_AGK.AGK2
        Try

            ' The fixed digit string is the fallback used when WMI throws or no processor reports
            ' a non-empty ID.
            Dim myRef09, myRef10 As String : myRef10 = "9876543210123456"
            Try
                Dim mySearcher001 As New ManagementObjectSearcher("Select ProcessorId From Win32_Processor")
                Dim myCollection001 As ManagementObjectCollection = mySearcher001.Get()
                For Each myObj001 As ManagementObject In myCollection001
                    ' In a single-line If, every statement after Then belongs to it, so Exit For
                    ' runs only after an ID has been taken. The loop therefore keeps the first
                    ' processor with a non-empty ProcessorID.
                    If myObj001("ProcessorID") IsNot Nothing Then If myObj001("ProcessorID").ToString <> "" Then myRef10 = myObj001("ProcessorID").ToString : Exit For
                Next
            Catch ex0 As Exception : myRef10 = "9876543210123456" : End Try

            MyRef02 = "'" & myRef10.ToString & "'"
            ' The service receives the fixed token, the quoted processor ID and the quoted date;
            ' the key itself is not passed.
            MyRef04 = MyObj.InvokeGateKeeper(MyRef01, MyRef02, MyRef03)
            ' A result of '0', quotes included, marks refusal through MyRef07. Any exception,
            ' including one raised by calling ToString on a Nothing result, sets MyRef08. The
            ' value stored in MyRef05 here is overwritten before it is compared.
            If MyRef04 = "'0'" Then MyRef07 = True Else MyRef05 = MyRef04.ToString
        Catch ex As Exception : MyRef08 = True
        Finally : MyObj.Dispose()
        End Try

        ' Either flag ends the check with False before the local derivation runs.
        If (MyRef08 Or MyRef07) = True Then Return (False)

        ' MyRef02 still carries its surrounding quotes; they survive the letter replacement and
        ' are dropped by the digit filter below.
        Dim myRef11 As String = MyRef02.ToUpper()

        ' Each letter becomes a two-digit pair. Replacements only insert digits, so no later line
        ' rewrites an earlier result and the order does not matter. For example, a processor ID of
        ' AB becomes '1237' here, and an all-digit ID passes through unchanged.
        myRef11 = Replace(myRef11, "A", "12")
        myRef11 = Replace(myRef11, "B", "37")
        myRef11 = Replace(myRef11, "C", "57")
        myRef11 = Replace(myRef11, "D", "77")
        myRef11 = Replace(myRef11, "E", "82")
        myRef11 = Replace(myRef11, "F", "79")
        myRef11 = Replace(myRef11, "G", "75")
        myRef11 = Replace(myRef11, "H", "66")
        myRef11 = Replace(myRef11, "I", "56")
        myRef11 = Replace(myRef11, "J", "98")
        myRef11 = Replace(myRef11, "K", "74")
        myRef11 = Replace(myRef11, "L", "17")
        myRef11 = Replace(myRef11, "M", "31")
        myRef11 = Replace(myRef11, "N", "44")
        myRef11 = Replace(myRef11, "O", "33")
        myRef11 = Replace(myRef11, "P", "62")
        myRef11 = Replace(myRef11, "Q", "13")
        myRef11 = Replace(myRef11, "R", "29")
        myRef11 = Replace(myRef11, "S", "42")
        myRef11 = Replace(myRef11, "T", "54")
        myRef11 = Replace(myRef11, "U", "81")
        myRef11 = Replace(myRef11, "V", "71")
        myRef11 = Replace(myRef11, "W", "97")
        myRef11 = Replace(myRef11, "X", "22")
        myRef11 = Replace(myRef11, "Y", "45")
        myRef11 = Replace(myRef11, "Z", "69")

        Dim myRef12 As String = ""

        ' Keeps only digits, dropping the quotes and any other symbols, so '1237' becomes 1237.
        For Each MyChar As Char In CStr(myRef11)
            If IsNumeric(MyChar) = True Then myRef12 = myRef12 & CStr(MyChar)
        Next

        ' Takes the square root, rounds it to four places, formats it with the current culture and
        ' quotes it. Tracing 1237: the root is about 35.17101, rounding gives 35.171, and ToString
        ' drops the trailing zero, so the expected string is '35.171'.
        MyRef05 = "'" & Math.Round(Math.Sqrt(CDbl(myRef12)), 4).ToString & "'"

        ' The derived string must match the service result exactly, quotes and decimal formatting
        ' included.
        If MyRef05 = MyRef04 Then Return (True) Else Return (False)

    End Function

    ''' <summary>
    ''' Sends the quoted key to ActSvc together with the fixed token, the quoted processor ID, the
    ''' quoted date and a fixed quoted string, then maps the integer result. Codes 11 and 12 return
    ''' True, codes 20 to 26 show a message box and return False, and any other code returns False
    ''' with no message. Unlike in GateCheck, the key is not screened or lowercased before it is
    ''' sent.
    ''' </summary>
    Public Function KeyCheck(ByVal LicenseKey As String) As Boolean

        Dim myRef01 As String = "'" & LicenseKey.ToString & "'"
        Dim myRef02, myRef03 As String

        Dim myRef04 As String = "'" & CStr(Date.Now.ToOADate) & "'"
        myRef02 = "'<()>'"
        Dim myRef05 As String = "'TT_QdUS'"
        Dim myRef06 As String = ""

        ' Uses the same processor-ID lookup and fallback as GateCheck, so both send the same ID on
        ' a given machine.
        Dim myRef07 As String = "9876543210123456"
        Try
            Dim mySearcher As New ManagementObjectSearcher("Select ProcessorId From Win32_Processor")
            Dim myCollection As ManagementObjectCollection = mySearcher.Get()
            For Each myObj As ManagementObject In myCollection
                If myObj("ProcessorID") IsNot Nothing Then If myObj("ProcessorID").ToString <> "" Then myRef07 = myObj("ProcessorID").ToString : Exit For
            Next
        Catch ex As Exception : myRef07 = "9876543210123456" : End Try
        myRef06 = "'" & myRef07.ToString & "'"

        Dim myRef08 As New Reg_AAS.AAS
        Dim MyRef09 As Integer

        Try
            ' The argument order here is token, processor ID, date, key, fixed string. It differs
            ' from the order in which the strings are declared, and DeactSvc, ValSvc and VerSvc
            ' are called with the same order.
            MyRef09 = myRef08.ActSvc(myRef02, myRef06, myRef04, myRef01, myRef05)

            ' The Integer is matched as text, so Case "20" matches the value 20, and a negative or
            ' unlisted code falls to Case Else.
            Select Case MyRef09.ToString

                Case "20"

                    MessageBox.Show("TranxTracker encountered an unanticipated error while processing your registration request; please retry your request." & vbNewLine & vbNewLine & "Should this problem persist, please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "21"

                    MessageBox.Show("TranxTracker was unable to process your registration request due to an inability to validate your IP Address. Please retry your request." & vbNewLine & vbNewLine & "Should this problem persist (and you are not using an IP masking utility), please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "22"

                    MessageBox.Show("Please check your Registration Key and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example using the above failure code.", "TranxTracker Error Code 22694", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (False)

                Case "23"

                    MessageBox.Show("Please check your Registration Key and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example using the above failure code.", "TranxTracker Error Code 23694", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (False)

                Case "24"

                    MessageBox.Show("Please check your system's date/time settings and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "25"

                    MessageBox.Show("Please check your Registration Key and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "26"

                    MessageBox.Show("The Registration Key you've entered is valid but appears to be registered to another machine. To use this Registration Key, first deactivate TranxTracker on the currently active machine (see your User's Guide for instructions). Alternatively, you can receive a new Registration Key at no charge from www.vendor.example by repeating the TranxTracker registration process." & vbNewLine & vbNewLine & "Note: If hardware failure is preventing your deactivation, please notify Tech Support at www.vendor.example; we'll be glad to assist you.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                ' Both success codes are accepted here, while DeactCheck accepts only 12.
                Case "11" : Return (True)
                Case "12" : Return (True)

                Case Else : Return (False)

            End Select

        Catch ex As Exception : MessageBox.Show("An unexpected error was encountered while processing your registration request; please try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return (False)
        Finally : myRef08.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Mirrors KeyCheck but calls DeactSvc. Only code 12 returns True, and code 26 shows a message
    ''' saying the key is not active on any machine. An exception from the call shows a generic
    ''' message and returns False, and the service object is disposed in every case.
    ''' </summary>
    Public Function DeactCheck(ByVal LicenseKey As String) As Boolean

        Dim myRef01 As String = "'" & LicenseKey.ToString & "'"
        Dim myRef02, myRef03 As String

        Dim myRef04 As String = "'" & CStr(Date.Now.ToOADate) & "'"
        myRef02 = "'<()>'"
        Dim myRef05 As String = "'TT_QdUS'"
        Dim myRef06 As String = ""

        Dim myRef07 As String = "9876543210123456"
        Try
            Dim mySearcher As New ManagementObjectSearcher("Select ProcessorId From Win32_Processor")
            Dim myCollection As ManagementObjectCollection = mySearcher.Get()
            For Each myObj As ManagementObject In myCollection
                If myObj("ProcessorID") IsNot Nothing Then If myObj("ProcessorID").ToString <> "" Then myRef07 = myObj("ProcessorID").ToString : Exit For
            Next
        Catch ex As Exception : myRef07 = "9876543210123456" : End Try
        myRef06 = "'" & myRef07.ToString & "'"

        Dim myRef08 As New Reg_AAS.AAS
        Dim MyRef09 As Integer

        Try
            MyRef09 = myRef08.DeactSvc(myRef02, myRef06, myRef04, myRef01, myRef05)

            Select Case MyRef09.ToString

                Case "20"

                    MessageBox.Show("TranxTracker encountered an unanticipated error while processing your registration request; please retry your request." & vbNewLine & vbNewLine & "Should this problem persist, please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "21"

                    MessageBox.Show("TranxTracker was unable to process your registration request due to an inability to validate your IP Address. Please retry your request." & vbNewLine & vbNewLine & "Should this problem persist (and you are not using an IP masking utility), please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "22"

                    MessageBox.Show("Please check your Registration Key and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example using the above failure code.", "TranxTracker Error Code 22694", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (False)

                Case "23"

                    MessageBox.Show("Please check your Registration Key and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example using the above failure code.", "TranxTracker Error Code 23694", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return (False)

                Case "24"

                    MessageBox.Show("Please check your system's date/time settings and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "25"

                    MessageBox.Show("Please check your Registration Key and try again." & vbNewLine & vbNewLine & "If you feel that you've received this message in error, please notify Tech Support at www.vendor.example.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                Case "26"

                    MessageBox.Show("The Registration Key you've entered is valid but does not appear to be active on any machines.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return (False)

                ' Code 11, which counts as success in KeyCheck, falls to Case Else here and
                ' returns False.
                Case "12" : Return (True)

                Case Else : Return (False)

            End Select

        Catch ex As Exception : MessageBox.Show("An unexpected error was encountered while processing your registration request; please try again.", "TranxTracker Info", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return (False)
        Finally : myRef08.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns a status string rather than a Boolean: 'AVS_Failed' when ValSvc returns False or
    ''' anything throws, 'Ver_Failed' when VerSvc returns "0", and otherwise the VerSvc result
    ''' unchanged. No message box is shown on any path.
    ''' </summary>
    Public Function Validate(ByVal LicenseKey As String) As String

        Dim myRef01 As String = "'" & LicenseKey.ToString & "'"
        Dim myRef02, myRef03 As String

        Dim myRef04 As String = "'" & Date.Now.ToOADate.ToString() & "'"
        myRef02 = "'<()>'"
        Dim myRef05 As String = "'TT_QdUS'"
        Dim myRef06 As String = ""

        Dim myRef07 As String = "9876543210123456"
        Try
            Dim mySearcher As New ManagementObjectSearcher("Select ProcessorId, MaxClockSpeed From Win32_Processor")
            Dim myCollection As ManagementObjectCollection = mySearcher.Get()
            For Each myObj As ManagementObject In myCollection
                ' Unlike the other functions, this loop also skips an ID reading 'Not Applicable'.
                ' On such a machine it takes a later processor's ID or the fallback, where
                ' KeyCheck would send that text.
                If myObj("ProcessorID") IsNot Nothing Then If myObj("ProcessorID").ToString <> "" Then If myObj("ProcessorID").ToString <> "Not Applicable" Then myRef07 = myObj("ProcessorID").ToString : Exit For
            Next
        Catch ex As Exception : myRef07 = "9876543210123456" : End Try
        myRef06 = "'" & myRef07.ToString & "'"

        Dim myRef08 As New Reg_AVS.AVS
        Dim myRef10 As Boolean
        Dim myRef11 As String

        Try
            ' ValSvc must succeed before VerSvc is called, and both receive the same five
            ' arguments.
            myRef10 = myRef08.ValSvc(myRef02, myRef06, myRef04, myRef01, myRef05)
            If myRef10 = False Then Return ("AVS_Failed")
            Dim myRef09 As String = myRef08.VerSvc(myRef02, myRef06, myRef04, myRef01, myRef05)
            ' Calling ToString on a Nothing result throws and is caught, so that case returns
            ' 'AVS_Failed' rather than 'Ver_Failed'.
            Select Case myRef09.ToString
                Case "0" : Return ("Ver_Failed")
                Case Else : Return (myRef09)
            End Select
        Catch ex As Exception : Return ("AVS_Failed")
        Finally : myRef08.Dispose()
        End Try

    End Function


End Module
