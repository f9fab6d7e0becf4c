Imports System.Management
Module mod_Licensing
    Public appGUID As String
    ''' <summary>
    ''' Folder and file path of the encrypted license; empty until Check_License fills them, so the
    ''' save, load and delete routines need that call first.
    ''' </summary>
    Public licPath As String
    Public licPathName As String
    ''' <summary>
    ''' Shared current license. Get_License_Info replaces it, Delete_License_Info clears it, and
    ''' Check_License treats any non-Nothing value as a valid license.
    ''' </summary>
    Public LicInfo As clsLicenseInfo

    Public logoPathName As String

    ''' <summary>
    ''' Check_License resets this to False before choosing endpoints, so its value beforehand has no
    ''' effect.
    ''' </summary>
    Public IsStaging As Boolean

    ''' <summary>
    ''' Service endpoints read by Get_Timestamp and the three Post functions; Check_License assigns
    ''' them.
    ''' </summary>
    Public URI_Timestamp As String
    Public URI_Activate As String
    Public URI_Release As String
    Public URI_Licenses As String
    Public URI_JALNENEX_Portal As String

    ''' <summary>
    ''' Attempts per request. After failures 1, 2 and 3 the loops sleep 5, 10 and 15 seconds, so a
    ''' request that never succeeds waits 30 seconds plus its timeouts.
    ''' </summary>
    Public Const MaxNumPostTrials As Integer = 3

    ''' <summary>
    ''' Check_License ends the program when the clock reads earlier than this date.
    ''' </summary>
    Public Version_Creation_Date As Date

    ''' <summary>
    ''' Joins the MAC list and the processor ID with "||". Two adapters A and B and CPU ID C give
    ''' "A||B||C"; with no adapters the result starts with "||".
    ''' </summary>
    Public Function Get_Machine_Fingerprint() As String

        Dim strBuilder As String
        strBuilder = Get_MAC_Addresses_List() & "||" & Get_CPU_ID()

        Get_Machine_Fingerprint = strBuilder

    End Function

    Public Function Get_MAC_Addresses_List() As String
        Dim MAC_Address_List As String

        Dim MAC_Addresses_Collection = GetDurableMACAddresses()

        MAC_Address_List = ""

        ' Separators go only between entries, so one address yields just that address and none
        ' yields an empty string.
        If MAC_Addresses_Collection.Count > 0 Then

            For MAC_Addr_Num As Integer = 0 To MAC_Addresses_Collection.Count - 1

                MAC_Address_List += MAC_Addresses_Collection(MAC_Addr_Num)

                If MAC_Addr_Num < MAC_Addresses_Collection.Count - 1 Then

                    MAC_Address_List += "||"

                End If

            Next

        End If

        Get_MAC_Addresses_List = MAC_Address_List

    End Function

    ''' <summary>
    ''' Keeps only Ethernet and Wi-Fi adapters, so loopback and tunnel interfaces never reach the
    ''' fingerprint. Each address is the hex string from PhysicalAddress.ToString, with no
    ''' separators.
    ''' </summary>
    Public Function GetDurableMACAddresses() As IEnumerable(Of String)

        Dim macAddressList = From nic In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                             Where {Net.NetworkInformation.NetworkInterfaceType.Ethernet,
                                    Net.NetworkInformation.NetworkInterfaceType.Wireless80211}.Contains(nic.NetworkInterfaceType)
                             Select macAddress = nic.GetPhysicalAddress().ToString()
        Return macAddressList

    End Function

    ''' <summary>
    ''' Returns the ProcessorId of the first processor WMI lists. If the query throws, including
    ''' when ProcessorId is Nothing, a fixed fallback string is returned. With no processors listed,
    ''' the result is empty.
    ''' </summary>
    Public Function Get_CPU_ID() As String
        Dim CPUInfo As String = String.Empty

        Dim query As ManagementClass
        Dim objCollection As ManagementObjectCollection
        Dim CPU_Obj As ManagementObject

        Try
            query = New ManagementClass("Win32_Processor")
            objCollection = query.GetInstances

            For Each CPU_Obj In objCollection
                If CPUInfo = String.Empty Then
                    CPUInfo = CPU_Obj.Properties("ProcessorId").Value.ToString()
                End If
            Next
        Catch ex As Exception
            CPUInfo = "F97C3423F115F98"
        End Try

        Get_CPU_ID = CPUInfo
    End Function

    Public Function Get_Operating_System() As String

        Get_Operating_System = My.Computer.Info.OSFullName

    End Function

    Public Function Get_System_RAM() As String

        ' Bytes are converted to gigabytes and rounded to a whole number with thousands grouping,
        ' so 15.9 GB of memory formats as "16 GB".
        Get_System_RAM = Format(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024 / 1024, "###,###,##0 GB")

    End Function

    Public Function Get_Application_Version() As String

        Get_Application_Version = My.Application.Info.Version.Major _
                            & "." & My.Application.Info.Version.Minor _
                            & "." & My.Application.Info.Version.Build _
                            & "." & My.Application.Info.Version.Revision

    End Function

    ''' <summary>
    ''' Reports only whether a network connection is up, not whether the licensing server can be
    ''' reached. Any failure is logged and returns False.
    ''' </summary>
    Public Function HaveInternetConnection() As Boolean

        Try
            HaveInternetConnection = My.Computer.Network.IsAvailable
        Catch ex As Exception
            Log_Message("HaveInternetConnection Failed: " & Now.ToString)
            HaveInternetConnection = False
        End Try

    End Function

    ''' <summary>
    ''' Sends the body with a 3-second timeout and returns the response text. HTTP error statuses
    ''' still return their body, read from the WebException, so callers can deserialize server error
    ''' replies.
    ''' </summary>
    Private Function SendRequest(ByVal uri As Uri, ByVal jsonDataBytes As Byte(), ByVal contentType As String, ByVal method As String) As String
        Dim response As String
        Dim reader As System.IO.StreamReader
        Dim responseStream As System.IO.Stream

        ' Create the web request  
        Dim request As Net.WebRequest = Net.WebRequest.Create(uri)

        ' Set type to POST  
        request.ContentType = contentType
        request.Method = method

        ' Create and fill a stream to used to post the data.  
        request.ContentLength = jsonDataBytes.Length
        request.Timeout = 3000
        Dim requestStream As System.IO.Stream

        ' Failures while writing the body are outside the Try and propagate to the caller's retry
        ' loop.
        requestStream = request.GetRequestStream()
        requestStream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
        requestStream.Close()

        ' Get the response.  
        response = ""
        Try
            Dim aResponse As Net.HttpWebResponse
            aResponse = CType(request.GetResponse(), Net.HttpWebResponse)
            responseStream = aResponse.GetResponseStream()
        Catch webEx As Net.WebException
            responseStream = webEx.Response.GetResponseStream()
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try

        ' If some other exception was caught, responseStream is unset and this constructor throws,
        ' which the caller's loop counts as a failed attempt.
        reader = New System.IO.StreamReader(responseStream)
        response = reader.ReadToEnd()
        reader.Close()
        responseStream.Close()

        Return response

    End Function

    ''' <summary>
    ''' Fetches the server time with GET, default credentials and a 10-second timeout, retrying as
    ''' MaxNumPostTrials describes. The callers treat the sentinel "FAIL" as failure, so that exact
    ''' text can never be a usable timestamp.
    ''' </summary>
    Public Function Get_Timestamp() As String

        Dim numAttempts As Integer = 0
        Dim waitTime As Integer = 5

        Do While numAttempts < mod_Licensing.MaxNumPostTrials

            Try

                Dim request As Net.WebRequest
                Dim reader As System.IO.StreamReader
                Dim responsestream As System.IO.Stream

                Dim response As Net.WebResponse

                request = Net.WebRequest.Create(mod_Licensing.URI_Timestamp)

                request.Credentials = System.Net.CredentialCache.DefaultCredentials

                request.Timeout = 10000

                response = request.GetResponse()

                Console.WriteLine(CType(response, Net.HttpWebResponse).StatusDescription)

                responsestream = response.GetResponseStream()
                reader = New System.IO.StreamReader(responsestream)

                Dim resultsFromServer As String = reader.ReadToEnd()

                Dim myt As clsTimestamp = Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsTimestamp)(resultsFromServer)

                reader.Close()
                response.Close()

                ' Exit Function returns this already-assigned value; a missing timestamp field
                ' yields Nothing rather than "FAIL".
                Get_Timestamp = myt.timestamp

                Exit Function

            Catch ex As Exception

                numAttempts = numAttempts + 1

                waitTime = 5 * numAttempts

                System.Threading.Thread.Sleep(waitTime * 1000)

            End Try

        Loop

        ' Reached only after every attempt threw.
        Get_Timestamp = "FAIL"

    End Function

    ''' <summary>
    ''' Gets a server timestamp, hashes it, gathers device and software details, then posts the JSON
    ''' with retries. Returns Nothing if the timestamp or every post fails. A hashing failure shows
    ''' a message and throws ApplicationException to the caller.
    ''' </summary>
    Public Function Post_Subcription_Activation(ByVal subscription As String,
                                       ByVal email As String) As clsActivation_Response

        Dim newSubscriptionActivation As clsSubcription_Activation
        Dim jsonData As String
        Dim jsonDataBytes As Byte()

        Dim strTimestamp As String = Get_Timestamp()

        If strTimestamp = "FAIL" Then

            Log_Message("Failure getting timestamp from server for Post_Subcription_Activation.")
            Return Nothing
        End If

        Dim signedtimestamp As String = ""
        Try

            ' BCrypt with a fixed salt gives the same hash for the same timestamp, so the receiver
            ' can recompute it from the plain timestamp sent alongside.
            signedtimestamp = BCrypt.Net.BCrypt.HashPassword(strTimestamp, "$2a$10$SIGNINGSALTPLACEHOLDER")

        Catch ex As Exception
            Dim msg As String = "Error signing timestamp."
            MsgBox(msg)
            Throw New ApplicationException("Error signing timestamp")
        End Try

        ' Each device probe falls back to "UNAVAILABLE", so activation is still posted when
        ' hardware queries fail.
        Dim str_Fingerprint As String
        Try
            str_Fingerprint = Get_Machine_Fingerprint()
        Catch ex As Exception
            str_Fingerprint = "UNAVAILABLE"
        End Try

        Dim str_Operating_System As String
        Try
            str_Operating_System = Get_Operating_System()
        Catch ex As Exception
            str_Operating_System = "UNAVAILABLE"
        End Try

        Dim str_RAM As String
        Try
            str_RAM = Get_System_RAM()
        Catch ex As Exception
            str_RAM = "UNAVAILABLE"
        End Try

        Dim mydevice As New clsDevice(str_Fingerprint, str_Operating_System, str_RAM)


        Dim softw As New clsSoftware("JALNENEX.FeedbankManager", Get_Application_Version())

        newSubscriptionActivation = New clsSubcription_Activation(strTimestamp, signedtimestamp,
                                                                  subscription, email, mydevice, softw)

        ' The body is serialized once, so every retry resends the same timestamp and hash.
        jsonData = Newtonsoft.Json.JsonConvert.SerializeObject(newSubscriptionActivation)

        jsonDataBytes = System.Text.Encoding.UTF8.GetBytes(jsonData)

        Dim uriPost As New Uri(mod_Licensing.URI_Activate)

        Dim numAttempts As Integer = 0
        Dim waitTime As Integer = 5

        Do While numAttempts < mod_Licensing.MaxNumPostTrials

            Try

                Dim response As String

                response = SendRequest(uriPost, jsonDataBytes, "application/json", "POST")

                ' A reply that is not valid JSON for the response type throws here and counts as a
                ' failed attempt.
                Post_Subcription_Activation = Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsActivation_Response)(response)

                Exit Function

            Catch ex As Exception

                numAttempts = numAttempts + 1

                waitTime = 5 * numAttempts

                System.Threading.Thread.Sleep(waitTime * 1000)

            End Try

        Loop

        Log_Message("Failure posting for Post_Subcription_Activation.")

        Post_Subcription_Activation = Nothing

    End Function

    ''' <summary>
    ''' Same sequence as activation, posted to URI_Release without an email. Here the hashing and
    ''' device probes are unguarded, so their exceptions reach the caller instead of becoming
    ''' "UNAVAILABLE".
    ''' </summary>
    Public Function Post_Subcription_Release(ByVal license As String) As clsSubscription_Release_Response

        Dim newSubscriptionRelease As clsSubscription_Release
        Dim jsonData As String
        Dim jsonDataBytes As Byte()

        Dim strTimestamp As String = Get_Timestamp()

        If strTimestamp = "FAIL" Then

            Log_Message("Failure getting timestamp from server for Post_Subcription_Release.")
            Return Nothing
        End If

        Dim signedTimestamp As String
        signedTimestamp = BCrypt.Net.BCrypt.HashPassword(strTimestamp, "$2a$10$SIGNINGSALTPLACEHOLDER")

        Dim str_Fingerprint As String = Get_Machine_Fingerprint()

        Dim str_Operating_System As String = Get_Operating_System()

        Dim str_RAM As String = Get_System_RAM()

        Dim mydevice As New clsDevice(str_Fingerprint, str_Operating_System, str_RAM)

        Dim softw As New clsSoftware("JALNENEX.FeedbankManager", Get_Application_Version())

        newSubscriptionRelease = New clsSubscription_Release(strTimestamp, signedTimestamp,
                                                             license, mydevice, softw)

        jsonData = Newtonsoft.Json.JsonConvert.SerializeObject(newSubscriptionRelease)
        jsonDataBytes = System.Text.Encoding.UTF8.GetBytes(jsonData)

        Dim uriPost As New Uri(mod_Licensing.URI_Release)

        Dim numAttempts As Integer = 0
        Dim waitTime As Integer = 5

        Do While numAttempts < mod_Licensing.MaxNumPostTrials

            Try

                Dim response As String

                response = SendRequest(uriPost, jsonDataBytes, "application/json", "POST")

                Post_Subcription_Release = Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsSubscription_Release_Response)(response)

                Exit Function

            Catch ex As Exception

                numAttempts = numAttempts + 1

                waitTime = 5 * numAttempts

                System.Threading.Thread.Sleep(waitTime * 1000)

            End Try

        Loop

        Log_Message("Failure posting for Post_Subcription_Release.")

        Post_Subcription_Release = Nothing

    End Function

    ''' <summary>
    ''' Same sequence as activation but posting a license key and email to URI_Licenses, with
    ''' unguarded hashing and device probes as in the release call.
    ''' </summary>
    Public Function Post_Subcription_License(ByVal license As String,
                                       ByVal email As String) As clsLicense_Response

        Dim newSubscriptionLicense As clsSubcription_License
        Dim jsonData As String
        Dim jsonDataBytes As Byte()

        Dim strTimestamp As String = Get_Timestamp()

        If strTimestamp = "FAIL" Then

            Log_Message("Failure getting timestamp from server for Post_Subcription_License.")
            Return Nothing
        End If

        Dim signedtimestamp As String
        signedtimestamp = BCrypt.Net.BCrypt.HashPassword(strTimestamp, "$2a$10$SIGNINGSALTPLACEHOLDER")

        Dim str_Fingerprint As String = Get_Machine_Fingerprint()

        Dim str_Operating_System As String = Get_Operating_System()

        Dim str_RAM As String = Get_System_RAM()

        Dim mydevice As New clsDevice(str_Fingerprint, str_Operating_System, str_RAM)

        Dim softw As New clsSoftware("JALNENEX.FeedbankManager", Get_Application_Version())

        newSubscriptionLicense = New clsSubcription_License(strTimestamp, signedtimestamp,
                                                            license, email, mydevice, softw)

        jsonData = Newtonsoft.Json.JsonConvert.SerializeObject(newSubscriptionLicense)

        jsonDataBytes = System.Text.Encoding.UTF8.GetBytes(jsonData)

        Dim uriPost As New Uri(mod_Licensing.URI_Licenses)

        Dim numAttempts As Integer = 0
        Dim waitTime As Integer = 5

        Do While numAttempts < mod_Licensing.MaxNumPostTrials

            Try

                Dim response As String

                response = SendRequest(uriPost, jsonDataBytes, "application/json", "POST")

                Post_Subcription_License = Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsLicense_Response)(response)

                Exit Function

            Catch ex As Exception

                numAttempts = numAttempts + 1

                waitTime = 5 * numAttempts

                System.Threading.Thread.Sleep(waitTime * 1000)

            End Try

        Loop

        Log_Message("Failure posting for Post_Subcription_License.")

        Post_Subcription_License = Nothing

    End Function

    ''' <summary>
    ''' Requires LicInfo to be non-Nothing, because the With block only sets members. The
    ''' fingerprint is recomputed for this machine, and the expiry date is split into month, day and
    ''' year. Company must not be Nothing.
    ''' </summary>
    Public Sub Save_License_Info(ByVal License As String, ByVal Email As String,
                                  ByVal ExpDate As Date, ByVal Company As clsCompany)

        With LicInfo

            .Fingerprint = Get_Machine_Fingerprint()
            .License = License
            .Email = Email
            .ExpMonth = ExpDate.Month
            .ExpDay = ExpDate.Day
            .ExpYear = ExpDate.Year
            .Subscription_Type = .Subscription_Type

            ' Copies the company into a fresh instance so later changes to the caller's object do
            ' not alter the saved license.
            .Company = New clsCompany
            .Company.id = Company.id
            .Company.logo = Company.logo

        End With

        Dim jsonData As String
        ' Serializes the whole LicInfo, encrypts it, then overwrites the file; CreateDirectory
        ' does nothing if the folder already exists.
        jsonData = mod_EncryptionFunctions.StringEncrypt(Newtonsoft.Json.JsonConvert.SerializeObject(LicInfo), "LICENSE_FILE_KEY_PLACEHOLDER")

        System.IO.Directory.CreateDirectory(licPath)

        System.IO.File.WriteAllText(licPathName, jsonData)

    End Sub

    ''' <summary>
    ''' Reads, decrypts and deserializes in three stages. Any stage failing returns Nothing and
    ''' leaves LicInfo as it was; only a full success replaces the shared LicInfo.
    ''' </summary>
    Public Function Get_License_Info() As clsLicenseInfo

        Dim s, sDecrypted As String

        Try

            s = System.IO.File.ReadAllText(licPathName)

        Catch ex As Exception

            Return Nothing

        End Try

        Try

            sDecrypted = mod_EncryptionFunctions.StringDecrypt(s, "LICENSE_FILE_KEY_PLACEHOLDER")

        Catch ex As Exception

            Return Nothing

        End Try

        Try

            LicInfo = Newtonsoft.Json.JsonConvert.DeserializeObject(Of clsLicenseInfo)(sDecrypted)

        Catch ex As Exception

            Return Nothing

        End Try

        Get_License_Info = LicInfo

    End Function

    ''' <summary>
    ''' Errors from either delete are ignored. Clearing LicInfo makes Check_License see no license
    ''' afterwards.
    ''' </summary>
    Public Sub Delete_License_Info()

        Try
            System.IO.File.Delete(licPathName)
        Catch ex As Exception
        End Try

        Try
            System.IO.File.Delete(logoPathName)
        Catch ex As Exception
        End Try

        LicInfo = Nothing

    End Sub

    ''' <summary>
    ''' Saves the company logo to logoPathName when a license is loaded. Any failure, including a
    ''' Nothing company or a missing folder, is silently ignored.
    ''' </summary>
    Public Sub Download_Program_Logo()

        If Not IsNothing(LicInfo) Then

            Try
                Dim MyWebClient As New System.Net.WebClient()
                MyWebClient.DownloadFile(LicInfo.Company.logo, logoPathName)
            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Downloads an image with a 3-second timeout and returns Nothing on failure. The listed
    ''' network, stream and invalid-image errors show a message box; other exception types
    ''' propagate.
    ''' </summary>
    Public Function GetImage(ByVal URL As String) As Image

        Dim _retImage As Image = Nothing

        Try

            Dim _Request As Net.HttpWebRequest = CType(Net.WebRequest.Create(URL), Net.HttpWebRequest)
            _Request.Timeout = 3000

            Using _Response As Net.HttpWebResponse = CType(_Request.GetResponse, Net.HttpWebResponse)
                If _Request.HaveResponse Then
                    If _Response.StatusCode = Net.HttpStatusCode.OK Then
                        ' Copying into a MemoryStream and rewinding to 0 is needed because
                        ' Image.FromStream reads from the current position; the stream is left
                        ' open because GDI+ needs it for the image's lifetime.
                        Dim _ImageStream As New System.IO.MemoryStream()
                        _Response.GetResponseStream.CopyTo(_ImageStream)
                        _ImageStream.Position = 0
                        _retImage = Image.FromStream(_ImageStream)
                    End If
                End If
            End Using
        Catch ex As Net.WebException
            MsgBox("A web exception has occured [" & URL & "]." & vbNewLine &
                    " System returned: " & ex.Message, MsgBoxStyle.Exclamation, "Error!")
        Catch ex As Net.ProtocolViolationException
            MsgBox("A protocol violation has occured [" & URL & "]." & vbNewLine &
                    "  System returned: " & ex.Message, MsgBoxStyle.Exclamation, "Error!")
        Catch ex As Net.Sockets.SocketException
            MsgBox("Socket error [" & URL & "]." & vbNewLine &
                    "  System returned: " & ex.Message, MsgBoxStyle.Exclamation, "Error!")
        Catch ex As System.IO.EndOfStreamException
            MsgBox("An IO stream exception has occured. System returned: " & ex.Message, MsgBoxStyle.Exclamation, "Error!")
        Catch ex As ArgumentException
            MsgBox("The content returned is not a valid image [" & URL & "]." & vbNewLine &
                    "  System returned: " & ex.Message, MsgBoxStyle.Exclamation, "Error!")
        End Try

        Return _retImage

    End Function

    ''' <summary>
    ''' Startup gate. It first rejects a clock set earlier than Version_Creation_Date, then sets the
    ''' endpoints and file paths that every other routine here depends on, then asks the server how
    ''' many license days remain.
    ''' </summary>
    Public Sub Check_License()

        Dim num_Days_Rem_License As Integer

        If Now < Version_Creation_Date Then

            Dim lerrmsg As String
            lerrmsg = "The date setting for this system has been set to a earlier date than the current date." &
                      vbCrLf & vbCrLf &
                      "Please set your system date to the correct date and run the program again."

            MsgBox(lerrmsg, vbInformation, "System Date Set Back")

            End

        End If

        ' Resetting the flag here means every call selects the first set of endpoints below.
        mod_Licensing.IsStaging = False

        If Not mod_Licensing.IsStaging Then

            mod_Licensing.URI_Timestamp = "https://api.licensing.example/subscriptions/timestamp"
            mod_Licensing.URI_Activate = "https://api.licensing.example/subscriptions/activate"
            mod_Licensing.URI_Release = "https://api.licensing.example/subscriptions/release"
            mod_Licensing.URI_Licenses = "https://api.licensing.example/subscriptions/licenses"

            mod_Licensing.URI_JALNENEX_Portal = "https://portal.licensing.example/account"

        Else

            mod_Licensing.URI_Timestamp = "http://api.staging.licensing.example/subscriptions/timestamp"
            mod_Licensing.URI_Activate = "http://api.staging.licensing.example/subscriptions/activate"
            mod_Licensing.URI_Release = "http://api.staging.licensing.example/subscriptions/release"
            mod_Licensing.URI_Licenses = "http://api.staging.licensing.example/subscriptions/licenses"

            mod_Licensing.URI_JALNENEX_Portal = "https://portal.licensing.example/account"

        End If

        'The stored licence and the company logo
        mod_Licensing.licPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JALNENEX", "FBM")
        ' License and logo share licPath, which Save_License_Info creates on demand.
        mod_Licensing.licPathName = System.IO.Path.Combine(licPath, "license.dat")
        mod_Licensing.logoPathName = System.IO.Path.Combine(licPath, "logo.png")

        Dim fstudysum As frmLicenseInfo
        fstudysum = New frmLicenseInfo

        num_Days_Rem_License = fstudysum.Check_License_on_Server(True)

        Dim have_valid_license As Boolean

        ' Validity here means only that a license object is loaded after the server check; its
        ' expiry is not examined.
        If Not IsNothing(mod_Licensing.LicInfo) Then
            have_valid_license = True
        Else
            have_valid_license = False
        End If

        ' Counts of 30 or more skip all dialogs. For example, 12 days with a loaded license shows
        ' the info dialog and then continues, whatever is chosen there.
        If num_Days_Rem_License < 30 Then

            If have_valid_license Then
                fstudysum.SetUp()
                fstudysum.ShowDialog()
            Else
                Dim ffrmSubscriptionActivation As New frmSubscriptionActivation(num_Days_Rem_License)
                ffrmSubscriptionActivation.SetUp()
                ffrmSubscriptionActivation.ShowDialog()
                ' After activation, the program ends if the new license has no days left or, with
                ' still no license, if the earlier count was 0 or less.
                If Not IsNothing(mod_Licensing.LicInfo) Then
                    If mod_Licensing.LicInfo.NumLicenseDaysRemaining <= 0 Then
                        End
                    End If
                Else
                    If num_Days_Rem_License <= 0 Then
                        End
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Never throws; logging errors are swallowed and the result is always False.
    ''' </summary>
    Public Function Log_Message(msg As String) As Boolean

        Try
            Write_To_Log_Message(msg)
        Catch ex As Exception
        End Try

        Log_Message = False

    End Function

    Public Sub Write_To_Log_Message(msg As String)

        ' The log sits in the application's startup folder, so it can only be written where that
        ' folder allows writes; failures are silently dropped.
        Dim file_name As String = Application.StartupPath & "\errlog.txt"

        Try

            ' Opening with OpenOrCreate and closing at once only makes sure the file exists before
            ' the append below.
            Dim fs As New System.IO.FileStream(file_name, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
            Dim sw As New System.IO.StreamWriter(CType(fs, System.IO.Stream))
            sw.Close()
            fs.Close()

            fs = New System.IO.FileStream(file_name, System.IO.FileMode.Append, System.IO.FileAccess.Write)
            sw = New System.IO.StreamWriter(CType(fs, System.IO.Stream))
            ' Each entry is the message, the current date and time, a separator line and two blank
            ' lines, all with CR LF endings.
            sw.Write("Message:  " & msg & Chr(13) & Chr(10))
            sw.Write("Date/Time: " & DateTime.Now.ToString() & Chr(13) & Chr(10))
            sw.Write("================================================" & Chr(13) & Chr(10))
            sw.Write(Chr(13) & Chr(10) & Chr(13) & Chr(10))

            sw.Close()
            fs.Close()

        Catch e As Exception
        End Try

    End Sub

End Module
