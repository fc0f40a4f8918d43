' Holds the product activation state: an expiry date, a trial flag, activated and perpetual flags
' for two editions, three option flags and an agreement type. That state is packed into a
' delimited string and encrypted by ToString, and the string constructor decrypts and unpacks it
' again. Keys come from a per-user or per-machine unique reference, which UniqueReference creates
' and stores in the registry when none exists. Trial, server and gold-master checks read other
' registry values or a licence XML file, decrypt them and compare their expiry with the current
' date. The same private EncryptString/DecryptString pair handles every encryption and decryption
' in the class.
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Principal
Imports System.IO
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Management
Imports System.Xml

Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' This class handles only Product Activation information i.e. Which modes are activated and if activation is 
''' perpetial. it is read from the registry at the startup of the application.
''' </summary>
''' <remarks></remarks>
Public Class ActivationInfo
    Private Const c_strXLocation As String = "XLocation"
    Private Const c_strYLocation As String = "YLocation"
    Private Const c_strZLocation As String = "ZLocation"

    Private Const c_strRenvarex As String = "Renvarex"
    Private Const c_strActivation As String = "Activation"

    ''' <summary>
    ''' Position of each field in the decrypted, delimiter-split activation code; it follows the
    ''' order ToString appends them in, so reordering members breaks decoding of codes already
    ''' issued.
    ''' </summary>
    Private Enum enumActivationComponentIndexes
        trExpiry
        trTrial
        trMEActivated
        trAEActivated
        trMEPerpetual
        trAEPerpetual
        trAEOptionExcelInterface
        trAEOptionProjectExport
        trAEOptionVisioImport
        trActivationType
    End Enum

    ''' <summary>
    ''' The member name, not its number, is written as the last field of an activation code and
    ''' matched back by name in the string constructor.
    ''' </summary>
    Public Enum enumActivationType
        StartUp ' Can create Custom tasks only
        Standard ' Product excluding Enterprise functionality
        Professional 'Entire product
        NotApplicable ' for Trial etc
    End Enum

    'Bug fix #TW-3472
    ''' <summary>
    ''' This function checks if the agreement type i.e. StartUp, Standard, Professional / NotApplicable (For Trial)
    ''' allows the feature to be run. This function should be extended as we add functional areas to the product.
    ''' </summary>
    ''' <param name="functionalArea">Functional area e.g. for GenerateE2E</param>
    ''' <param name="activationType">Agreement Type</param>
    ''' <returns>True if the activation type allows access to the feature</returns>
    ''' <remarks>Functional areas have to be added mannually. The list is in the code</remarks>
    Public Shared Function IsValidForAgreementType(ByVal functionalArea As ActivationInfo.enumFunctionalArea, _
                                                   ByVal activationType As ActivationInfo.enumActivationType) As Boolean
        ' Professional and NotApplicable reach Case Else and allow every area; only Standard and
        ' StartUp have deny lists.
        Select Case activationType
            Case enumActivationType.Standard
                ' Standard denies these eleven areas and allows the other five: DataManager,
                ' ReplaceData, ReplaceHyperlink, NewExcel and RunTaskSet.
                If (functionalArea = enumFunctionalArea.GenerateE2E) OrElse (functionalArea = enumFunctionalArea.GeneratePlanningChart) OrElse (functionalArea = enumFunctionalArea.GenerateMatchingRules) OrElse _
               (functionalArea = enumFunctionalArea.ExportToDatabase) OrElse (functionalArea = enumFunctionalArea.ExportToXMLHierarchy) OrElse _
               (functionalArea = enumFunctionalArea.ExportToXMLCatalogue) OrElse (functionalArea = enumFunctionalArea.ExportToProject) OrElse _
               (functionalArea = enumFunctionalArea.ImportFromXMLCatalogue) OrElse (functionalArea = enumFunctionalArea.GenerateProcessHierarchy) OrElse (functionalArea = enumFunctionalArea.ReplaceShape) _
               OrElse (functionalArea = enumFunctionalArea.ProcessMetrics) Then
                    Return False
                Else
                    Return True
                End If
            Case enumActivationType.StartUp
                ' StartUp denies all sixteen current members of enumFunctionalArea, so any member
                ' added later is allowed for StartUp until it is listed here too.
                If (functionalArea = enumFunctionalArea.GenerateE2E) OrElse (functionalArea = enumFunctionalArea.GeneratePlanningChart) OrElse _
               (functionalArea = enumFunctionalArea.ExportToDatabase) OrElse (functionalArea = enumFunctionalArea.ExportToXMLHierarchy) OrElse _
               (functionalArea = enumFunctionalArea.ExportToXMLCatalogue) OrElse (functionalArea = enumFunctionalArea.ExportToProject) OrElse _
               (functionalArea = enumFunctionalArea.ImportFromXMLCatalogue) OrElse (functionalArea = enumFunctionalArea.ProcessMetrics) OrElse (functionalArea = enumFunctionalArea.DataManager) OrElse _
               (functionalArea = enumFunctionalArea.GenerateProcessHierarchy) OrElse (functionalArea = enumFunctionalArea.ReplaceData) OrElse _
               (functionalArea = enumFunctionalArea.ReplaceHyperlink) OrElse (functionalArea = enumFunctionalArea.ReplaceShape) OrElse _
               (functionalArea = enumFunctionalArea.NewExcel) OrElse (functionalArea = enumFunctionalArea.GenerateMatchingRules) OrElse (functionalArea = enumFunctionalArea.RunTaskSet) Then
                    Return False
                Else
                    Return True
                End If
            Case Else
                ' We will grant NA access for now. Assumption if they can download this then they have a valid serial number
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Adding a member here grants it to every agreement type until IsValidForAgreementType is
    ''' extended to deny it.
    ''' </summary>
    Public Enum enumFunctionalArea
        GenerateE2E
        GeneratePlanningChart
        ExportToDatabase
        ExportToXMLHierarchy
        ExportToXMLCatalogue
        ExportToProject
        ImportFromXMLCatalogue
        ProcessMetrics
        DataManager
        GenerateProcessHierarchy
        ReplaceData
        ReplaceHyperlink
        ReplaceShape
        NewExcel
        GenerateMatchingRules
        RunTaskSet
    End Enum


    ''' <summary>
    ''' Decodes an encrypted activation code. With an empty unique reference it reads every field
    ''' using the registry-based key; with a reference it reads only the expiry. If decryption fails
    ''' nothing is set, so IsValid stays False and Expiry stays DateTime.MinValue.
    ''' </summary>
    Public Sub New(ByVal strActivationCode As String, ByVal strUniqueReference As String)
        Dim blnInvalid As Boolean
        Dim strFirstKey As String


        ' Both branches must give the same key that encrypted the code: the registry unique
        ' reference for client codes, or the decrypted server reference for codes from the licence
        ' file.
        If strUniqueReference = "" Then
            strFirstKey = UniqueReference
        Else
            strFirstKey = DecryptUniqueRef(strUniqueReference)
        End If

        ''May be that the Unique Reference has been created after the Activation Code was encrypted with 
        ''the user Id directly sometimes back. For this scenario, we encrypt the activation code using the 
        ''unique reference encrypted with the user Id and then we encrypt it directly. If an error occurs in 
        ''the 1st decryption then user reaches here for further decryption with the unique reference.
        Try
            ' DecryptString wraps every failure, including an empty code or a hash mismatch, in
            ' CryptographicException, so this one Catch covers all bad input.
            strActivationCode = DecryptString(strActivationCode, strFirstKey)

        Catch ex As CryptographicException
            blnInvalid = True
        End Try

        If Not (blnInvalid) Then
            Dim strComponents() As String

            ' Booleans were written as "-1" or "0" by ToString; CType of such a string to Boolean
            ' treats any non-zero number as True.
            strComponents = strActivationCode.Split(CType(c_mchrDelimiter, Char))

            If strComponents.GetUpperBound(0) < CInt(enumActivationComponentIndexes.trAEPerpetual) Then
                'Invalid code for trial
            End If

            ''We need to decrypt components at this beginning if the user opens an online serial number
            If strUniqueReference = "" Then
                'Short key length activation codes
                mdteExpiry = New DateTime(CType(strComponents(enumActivationComponentIndexes.trExpiry), Long))
                mblnTrial = CType(strComponents(enumActivationComponentIndexes.trTrial), Boolean)

                mblnMEActivated = CType(strComponents(enumActivationComponentIndexes.trMEActivated), Boolean)
                mblnAEActivated = CType(strComponents(enumActivationComponentIndexes.trAEActivated), Boolean)

                mblnMEPerpetual = CType(strComponents(enumActivationComponentIndexes.trMEPerpetual), Boolean)
                mblnAEPerpetual = CType(strComponents(enumActivationComponentIndexes.trAEPerpetual), Boolean)

                ' Trailing fields are optional. For example, a six-field code "ticks;0;-1;-1;0;0"
                ' has upper bound 5, so all three option flags stay False and the type stays
                ' NotApplicable.
                If strComponents.GetUpperBound(0) >= enumActivationComponentIndexes.trAEOptionExcelInterface Then
                    mblnAEOptionExcelInterface = CType(strComponents(enumActivationComponentIndexes.trAEOptionExcelInterface), Boolean)
                End If

                If strComponents.GetUpperBound(0) >= enumActivationComponentIndexes.trAEOptionProjectExport Then
                    mblnAEOptionProjectExport = CType(strComponents(enumActivationComponentIndexes.trAEOptionProjectExport), Boolean)
                End If

                If strComponents.GetUpperBound(0) >= enumActivationComponentIndexes.trAEOptionVisioImport Then
                    mblnAEOptionVisioImport = CType(strComponents(enumActivationComponentIndexes.trAEOptionVisioImport), Boolean)
                End If

                If strComponents.GetUpperBound(0) >= enumActivationComponentIndexes.trActivationType Then
                    ' Matches on the enum names ToString writes; any other text, including a
                    ' numeric value, falls to NotApplicable.
                    Select Case strComponents(enumActivationComponentIndexes.trActivationType)
                        Case enumActivationType.Professional.ToString
                            _activationType = enumActivationType.Professional
                        Case enumActivationType.Standard.ToString
                            _activationType = enumActivationType.Standard
                        Case enumActivationType.StartUp.ToString
                            _activationType = enumActivationType.StartUp
                        Case Else
                            _activationType = enumActivationType.NotApplicable
                    End Select
                End If
            Else
                ' Codes decoded with an explicit unique reference carry only the expiry ticks in
                ' field 0; all other flags keep their defaults of False.
                mdteExpiry = New DateTime(CType(strComponents(0), Long))
            End If

            ' The only place in this constructor that marks the object valid, reached only after
            ' decryption succeeded.
            mblnIsValid = True
        End If

    End Sub

    ''' <summary>
    ''' Full licence for intDays days from today, not trial and not perpetual. For example, intDays
    ''' = 30 sets the expiry to midnight thirty days ahead.
    ''' </summary>
    Public Sub New(ByVal intDays As Integer)
        mdteExpiry = Now.Date.Add(New TimeSpan(intDays, 0, 0, 0))
        mblnTrial = False
        mblnIsValid = True
        mblnMEActivated = True
        mblnAEActivated = True
        mblnMEPerpetual = False
        mblnAEPerpetual = False
        mblnAEOptionExcelInterface = True
        mblnAEOptionProjectExport = True
        mblnAEOptionVisioImport = True
    End Sub

    Public Sub New()
        ' Expiry is yesterday, so IsProductExpired returns True for either edition: activated, not
        ' perpetual, and the expiry is before today.
        mdteExpiry = Now.Date.Add(New TimeSpan(-1, 0, 0, 0))
        mblnTrial = True
        mblnIsValid = True
        mblnMEActivated = True
        mblnAEActivated = True
        mblnMEPerpetual = False
        mblnAEPerpetual = False
        mblnAEOptionExcelInterface = True
        mblnAEOptionProjectExport = True
        mblnAEOptionVisioImport = True
    End Sub

    ''' <summary>
    ''' Keeps strUniqueReference so that the UniqueReference getter, and therefore ToString,
    ''' encrypts with it instead of the registry value.
    ''' </summary>
    Friend Sub New(ByVal strUniqueReference As String, ByVal dteExpiry As Date, _
    ByVal blnTrial As Boolean, ByVal blnMEActivated As Boolean, ByVal blnAEActivated As Boolean, _
    ByVal blnMEPerpetual As Boolean, ByVal blnAEPerpetual As Boolean, ByVal blnAEOptionExcelInterface As Boolean, ByVal blnAEOptionProjectExport As Boolean, ByVal blnAEOptionVisioImport As Boolean)

        mstrUniqueReference = strUniqueReference
        mdteExpiry = dteExpiry
        mblnTrial = blnTrial
        mblnMEActivated = blnMEActivated
        mblnAEActivated = blnAEActivated
        mblnMEPerpetual = blnMEPerpetual
        mblnAEPerpetual = blnAEPerpetual
        mblnAEOptionExcelInterface = blnAEOptionExcelInterface
        mblnAEOptionProjectExport = blnAEOptionProjectExport
        mblnAEOptionVisioImport = blnAEOptionVisioImport
    End Sub

    Friend Function IsProductExpired(ByVal intProduct As trInterface.enumProducts) As Boolean
        ' IIf evaluates both arguments; it only selects the Analyst Edition flags when intProduct
        ' is trAnalystEdition and the other edition's flags for any other value.
        Dim blnActivated As Boolean = CType(IIf(intProduct = trInterface.enumProducts.trAnalystEdition, AEActivated, MEActivated), Boolean)
        Dim blnPerpetual As Boolean = CType(IIf(intProduct = trInterface.enumProducts.trAnalystEdition, AEPerpetual, MEPerpetual), Boolean)
        ' 19810 - Trial date expired - hence giving product in expired status.

        If blnActivated Then
            ' A trial licence is date-bound even when marked perpetual. The comparison is by date
            ' only, so an expiry equal to today is not expired, while yesterday's is.
            If Not blnPerpetual OrElse Trial Then
                Return (Me.Expiry.CompareTo(Now.Date) < 0)
            End If
        Else
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds the activation state from the code stored under the application's activation registry
    ''' key, decrypted with the registry unique reference.
    ''' </summary>
    Friend Shared Function GetCurrentActivationInfo() As ActivationInfo
        Dim info As ActivationInfo

        'Bug fix #TW-2981
        Dim appRegistryKey As Microsoft.Win32.RegistryKey = Renvarex.ProcessNavigator.Common.Activation.mdlMain.GetActivationRegistryKey

        Dim strActivationCode As String = CType(RegistryInterface.ReadValue(appRegistryKey, "", "ActivationCode", ""), String)

        info = New ActivationInfo(strActivationCode, "")

        ' A missing or undecryptable code yields the parameterless object: a trial that already
        ' expired yesterday.
        If info Is Nothing OrElse Not info.IsValid Then
            info = New ActivationInfo
        End If

        Return info
    End Function

    ''' <summary>
    ''' Returns True only when no activation code is stored for the application and the machine-wide
    ''' trial code decrypts to an expiry that has not yet passed.
    ''' </summary>
    Public Function TrialLicense() As Boolean
        Dim blnResult As Boolean = False
        Dim appRegistryKey As Microsoft.Win32.RegistryKey = Renvarex.ProcessNavigator.Common.Activation.mdlMain.GetActivationRegistryKey
        Dim strActivation As String = CType(RegistryInterface.ReadValue(appRegistryKey, "", "ActivationCode", ""), String)
        Dim strUniqueReference As String = CType(RegistryInterface.ReadValue(appRegistryKey, "", "UniqueReference", ""), String)

        ''If this is the first launch of the program as a trial then read the one time stored  Reference.

        If strActivation = "" Then
            ' First trial launch: the one-time trial values are read from a fixed location under
            ' HKEY_LOCAL_MACHINE instead of the application key.
            strActivation = CType(RegistryInterface.ReadValue(Registry.LocalMachine, "Software\Renvarex\TrialActivation", "ActivationCode", ""), String)
            strUniqueReference = CType(RegistryInterface.ReadValue(Registry.LocalMachine, "Software\Renvarex\TrialActivation", "UniqueReference", ""), String)
            blnResult = GetTrialInfo(strActivation, strUniqueReference)

        Else
            ' An activation code is already stored, so this is not treated as a first trial run.
            blnResult = False
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' Decrypts a trial code with the key from GetUniqueReferenceForTrial and reads only the expiry
    ''' ticks in field 0.
    ''' </summary>
    Private Function GetTrialInfo(ByVal strActivationCode As String, ByVal strUniqueRef As String) As Boolean
        Dim blnResult As Boolean = False
        Dim blnInvalid As Boolean
        Dim strFirstKey As String

        ''Before identifying the Unique reference after decrypting the selected Serial Number it is checked whether
        ''already it has been copied by online Serial Number and its randomly created. If not so, then create a new
        ''Unique reference.
        strFirstKey = GetUniqueReferenceForTrial(strUniqueRef)

        Try
            strActivationCode = DecryptString(strActivationCode, strFirstKey)

        Catch ex As CryptographicException
            blnInvalid = True
        End Try

        If Not (blnInvalid) Then
            Dim strComponents() As String

            strComponents = strActivationCode.Split(CType(c_mchrDelimiter, Char))

            If strComponents.GetUpperBound(0) < CInt(enumActivationComponentIndexes.trAEPerpetual) Then
                'Invalid code for trial
            End If

            mdteExpiry = New DateTime(CType(strComponents(0), Long))

            ' Compares against Now, including the time of day. mdteExpiry has already been
            ' overwritten even when this returns False.
            If mdteExpiry >= Now Then
                blnResult = True
            End If
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' Produces the decryption key for a trial code from a stored unique reference, or from the
    ''' current time when there is none or it is rejected.
    ''' </summary>
    Private Function GetUniqueReferenceForTrial(ByVal strUniqueRef As String) As String
        Dim strUniqueReference As String = Nothing
        Dim strInvalidUniqueReference As Boolean

        If strUniqueRef <> "" Then
            Dim strPattern As String = GetMachineID() & "<TRIAL-KEY-SUFFIX>"
            Try
                ' The key is the processor ID followed by a fixed suffix, so the stored reference
                ' only decrypts on the machine it was encrypted for.
                strUniqueRef = DecryptString(CType(strUniqueRef, String), strPattern)
            Catch ex As CryptographicException
                ' Second attempt with another key. The reference is marked invalid whichever
                ' attempt wins; if both fail, the still-encrypted text itself becomes the key.
                Try
                    strUniqueRef = DecryptString(CType(strUniqueRef, String), "")
                Catch ex1 As CryptographicException
                Finally
                End Try
                strInvalidUniqueReference = True
            Finally
            End Try

            strUniqueReference = strUniqueRef
        End If

        ' A valid reference is the hex form of a tick count; one dated in the future is discarded.
        ' For example, "3E8" is 1000 ticks, a date in year 1, so it is kept. Text that is not
        ' hexadecimal makes Convert.ToInt64 throw, and nothing here catches it. An empty result is
        ' replaced by Hex of the current ticks.
        If strUniqueReference <> "" AndAlso Not strInvalidUniqueReference AndAlso New Date(Convert.ToInt64(strUniqueReference, 16)).CompareTo(Now) > 0 Then strUniqueReference = ""

        ''This is the new scheme by which a random unique Reference is created everytime user runs the program in Trial mode with validation date.
        If strUniqueReference = "" Then strUniqueReference = Hex(Now.Ticks.ToString)

        Return strUniqueReference
    End Function

    'Bug fix #TW-2980
    ''' <summary>
    ''' This return the machine Id  of a CPU
    ''' </summary>
    ''' <returns>string object containing the Machine Id</returns>
    ''' <remarks></remarks>
    Private Function GetMachineID() As String

        Dim sMachineID As String = String.Empty
        ' Queries WMI for Win32_Processor instances; on a machine reporting none, the result stays
        ' an empty string.
        Dim mc As ManagementClass = New ManagementClass("win32_processor")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        For Each mo As ManagementObject In moc

            If sMachineID = "" Then
                ' Only the first processor's ID is used, so multi-socket machines still give a
                ' single stable value.
                sMachineID = mo.Properties("processorID").Value.ToString()
                Exit For
            End If
        Next

        Return sMachineID
    End Function

    ''' <summary>
    ''' Decrypts a server-side unique reference keyed on the processor ID plus mSSKey, falling back
    ''' to a second key the same way GetUniqueReferenceForTrial does.
    ''' </summary>
    Public Function DecryptUniqueRef(ByVal strUniqueRef As String) As String


        Dim Win32_Id As WindowsIdentity = WindowsIdentity.GetCurrent()

        Dim strTempUniqueRef As String
        Dim invalidKey As Boolean
        Dim strPattern As String = GetMachineID() & mSSKey

        Try
            strUniqueRef = DecryptString(CType(strUniqueRef, String), strPattern)
        Catch ex As CryptographicException
            Try
                strUniqueRef = DecryptString(CType(strUniqueRef, String), "")
            Catch ex1 As CryptographicException

            Finally
            End Try
            invalidKey = True

        Finally

        End Try


        strTempUniqueRef = strUniqueRef
        If strTempUniqueRef <> "" AndAlso Not invalidKey AndAlso New Date(Convert.ToInt64(strTempUniqueRef, 16)).CompareTo(Now) > 0 Then strTempUniqueRef = ""
        ' Returns the decrypted text; if both decryptions failed, the input comes back unchanged.
        Return strUniqueRef

    End Function

    ''' <summary>
    ''' Reads one named child of the root Activation element in the server licence XML, creating the
    ''' file with empty ActivationCode and UniqueReference elements if it is missing. Returns ""
    ''' when the server folder is not recorded or the element is absent.
    ''' </summary>
    Public Function ReadValue(ByVal strValueName As String) As String
        ''This function has been created to read activation code and unique reference from server registery path 
        ''which is different from the Client.
        Dim doc As New XmlDocument
        Dim objElement As Xml.XmlNode
        Dim strInstalledAt As String
        Dim strLicencePath As String

        ' With no resolver, Load does not fetch external resources referenced by the file.
        doc.XmlResolver = Nothing

        strInstalledAt = CType(RegistryInterface.ReadValue(Registry.LocalMachine, "Software\RenvarexServer\RenvarexServer2011", "InstallationFolder", ""), String)
        If String.IsNullOrEmpty(strInstalledAt) Then
            ' Falls back to the WOW6432Node path, where a 32-bit installer's
            ' HKEY_LOCAL_MACHINE\Software values appear on 64-bit Windows.
            strInstalledAt = CType(RegistryInterface.ReadValue(Registry.LocalMachine, "Software\Wow6432Node\RenvarexServer\RenvarexServer2011", "InstallationFolder", ""), String)
        End If

        If strInstalledAt <> "" Then
            ' The folder and subpath are joined without adding a separator, so the stored
            ' InstallationFolder is expected to end with one.
            strLicencePath = strInstalledAt & "RenvarexServer2011\Licence.xml"
            If File.Exists(strLicencePath) = False Then
                ' The skeleton file makes the following Load and SelectSingleNode work on a fresh
                ' server, returning "" for both values.
                Dim objXmlTextWriter As New Xml.XmlTextWriter(strLicencePath, System.Text.Encoding.UTF8)
                objXmlTextWriter.WriteStartDocument()
                objXmlTextWriter.WriteStartElement(c_strActivation)
                objXmlTextWriter.WriteElementString("ActivationCode", "")
                objXmlTextWriter.WriteElementString("UniqueReference", "")
                objXmlTextWriter.WriteEndElement()
                objXmlTextWriter.WriteEndDocument()
                objXmlTextWriter.Close()
            End If
            doc.Load(strLicencePath)

            ' Element names are case-sensitive in XPath, so strValueName must match the element
            ' name exactly, for example "ActivationCode".
            objElement = doc.SelectSingleNode("/" & c_strActivation & "/" & strValueName)
            If Not objElement Is Nothing Then
                Return objElement.InnerText.Trim
            Else
                Return ""
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Reads the GoldMaster value from the 64-bit registry view and returns True when it holds a
    ''' date still in the future. Expiry is updated whenever a date is found, even a past one.
    ''' </summary>
    Public Function GoldMaster() As Boolean

        Dim strExpiry As String
        Dim dteExpiry As Date
        Dim blnRet As Boolean = False
        Dim strPattern As String = "<GOLD-MASTER-KEY>"

        strExpiry = ""

        ' The 64-bit view is opened explicitly so a 32-bit process reads the same key a 64-bit one
        ' would.
        strExpiry = CType(RegistryInterface.ReadValue(Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64), "SOFTWARE\Renvarex\Process Navigator", "GoldMaster", ""), String)

        Try
            ' Decryption failures are swallowed; the IsDate test alone then decides the outcome.
            strExpiry = DecryptString(strExpiry.Trim, strPattern)
        Catch ex As CryptographicException
        Finally
        End Try

        ' IsDate and the implicit String-to-Date conversion on the next line both use the current
        ' culture's date format.
        If (IsDate(strExpiry)) Then
            dteExpiry = strExpiry
            If dteExpiry > Now Then
                blnRet = True
            Else
                blnRet = False
            End If
            mdteExpiry = dteExpiry
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' Validates the server licence: decodes the activation code from the licence XML with its
    ''' unique reference and returns True when the expiry is today or later. It also copies that
    ''' expiry into this object.
    ''' </summary>
    Public Function CheckServerActivation() As Boolean
        Dim strActivationCode As String = ReadValue("ActivationCode")
        Dim strUniqueRef As String = ReadValue("UniqueReference")
        ' A non-empty reference takes the constructor's DecryptUniqueRef path; an empty one falls
        ' back to the registry reference.
        Dim mobjActivationInfo As New ActivationInfo(strActivationCode, strUniqueRef)
        ' Round-tripping through ToShortDateString drops the time of day, so the comparison below
        ' is by date.
        Dim datExpiry As Date = mobjActivationInfo.mdteExpiry.ToShortDateString

        mdteExpiry = datExpiry
        ' A code that failed to decrypt leaves the expiry at DateTime.MinValue, year 1, which is
        ' before today, so the result is False.
        If (datExpiry.CompareTo(Now.Date) < 0) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Serializes the state in enumActivationComponentIndexes order, separated by ";", and encrypts
    ''' the result. This is the inverse of the empty-reference branch of the string constructor.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strComponents As New StringBuilder
        strComponents.Append(mdteExpiry.Ticks.ToString)
        strComponents.Append(c_mchrDelimiter)
        ' CType of True to Integer gives -1 and False gives 0. For example, a trial writes "-1",
        ' which the constructor reads back as True.
        strComponents.Append(CType(mblnTrial, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(CType(mblnMEActivated, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(CType(mblnAEActivated, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(CType(mblnMEPerpetual, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(CType(mblnAEPerpetual, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(CType(mblnAEOptionExcelInterface, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(CType(mblnAEOptionProjectExport, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(CType(mblnAEOptionVisioImport, Integer).ToString)
        strComponents.Append(c_mchrDelimiter)
        strComponents.Append(_activationType.ToString)

        Dim strUniqueReference As String = UniqueReference

        ' Encrypted with UniqueReference, so a stored code decrypts only where the same unique
        ' reference is available.
        Return EncryptString(strComponents.ToString, strUniqueReference)
    End Function

    Public ReadOnly Property Expiry() As Date
        Get
            Return mdteExpiry
        End Get
    End Property

    Public ReadOnly Property Trial() As Boolean
        Get
            Return mblnTrial
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean
        Get
            Return mblnIsValid
        End Get
    End Property

    Public ReadOnly Property MEActivated() As Boolean
        Get
            Return mblnMEActivated
        End Get
    End Property

    Public ReadOnly Property AEActivated() As Boolean
        Get
            Return mblnAEActivated
        End Get
    End Property

    Public ReadOnly Property MEPerpetual() As Boolean
        Get
            Return mblnMEPerpetual
        End Get
    End Property

    Public ReadOnly Property AEPerpetual() As Boolean
        Get
            Return mblnAEPerpetual
        End Get
    End Property

    Public ReadOnly Property AEOptionExcelInterface() As Boolean
        Get
            Return mblnAEOptionExcelInterface
        End Get
    End Property

    Public ReadOnly Property AEOptionProjectExport() As Boolean
        Get
            Return mblnAEOptionProjectExport
        End Get
    End Property

    Public ReadOnly Property AEOptionVisioImport() As Boolean
        Get
            Return mblnAEOptionVisioImport
        End Get
    End Property

    Public ReadOnly Property ActivationType() As enumActivationType
        Get
            Return _activationType
        End Get
    End Property

    Private Function IsUniqueReferenceRecorded() As Boolean
        Dim appRegistryKey As Microsoft.Win32.RegistryKey = Renvarex.ProcessNavigator.Common.Activation.mdlMain.GetActivationRegistryKey
        Return RegistryInterface.KeyValueExists(appRegistryKey, "", "UniqueReference")
    End Function

    ''' <summary>
    ''' The per-user key for activation codes. It uses the value given to the Friend constructor;
    ''' otherwise it reads the registry value, which is encrypted with the current user's SID, or
    ''' creates and stores a new one.
    ''' </summary>
    Friend Property UniqueReference() As String
        Get
            Dim appRegistryKey As Microsoft.Win32.RegistryKey
            Dim strUniqueRef As String
            Dim invalidKey As Boolean
            Dim strPattern As String
            Dim strUniqueReference As String = Nothing

            ' Only the Friend constructor sets mstrUniqueReference; all other instances go to the
            ' registry on every Get.
            If mstrUniqueReference <> "" Then
                strUniqueReference = mstrUniqueReference
            Else
                'Bug fix #TW-2981
                appRegistryKey = Renvarex.ProcessNavigator.Common.Activation.mdlMain.GetActivationRegistryKey

                strUniqueRef = CType(RegistryInterface.ReadValue(appRegistryKey, "", "UniqueReference", ""), String)

                If strUniqueRef <> "" Then
                    ''It was known that the Admin install option is stored as the User Id in the unique Reference 
                    ''in encrypted form. 17/2/2011---------------------------------

                    Dim Win32_Id As WindowsIdentity = WindowsIdentity.GetCurrent()

                    ' Get the user id
                    Dim strUserID As String = Win32_Id.User.Value
                    ' Upper-casing the SID keeps the key identical to the one the setter encrypts
                    ' with.
                    strUserID = strUserID.ToUpper
                    strPattern = strUserID

                    Try
                        strUniqueRef = DecryptString(strUniqueRef, strPattern)
                    Catch ex As CryptographicException
                        Try
                            strUniqueRef = DecryptString(strUniqueRef, "")
                        Catch ex1 As CryptographicException
                        Finally
                        End Try

                        ' Marks the reference invalid after either fallback outcome; if the second
                        ' key also failed, the still-encrypted registry text is what gets
                        ' returned.
                        invalidKey = True

                    Finally
                    End Try
                    ''-----------------------------------------------------------------------
                    strUniqueReference = strUniqueRef

                End If

                ' Same rule as for trial references: a valid reference whose hex tick count lies
                ' in the future is discarded and regenerated.
                If strUniqueReference <> "" AndAlso Not invalidKey AndAlso New Date(Convert.ToInt64(strUniqueReference, 16)).CompareTo(Now) > 0 Then strUniqueReference = ""

                If strUniqueReference = "" Then
                    strUniqueReference = Hex(Now.Ticks.ToString)
                    ' Storing the new reference through the setter before returning makes later
                    ' Gets yield the same key, so a code encrypted now can be decrypted on the
                    ' next launch.
                    UniqueReference = strUniqueReference
                End If
            End If

            Return strUniqueReference
        End Get
        Set(ByVal Value As String)

            Dim appRegistryKey As Microsoft.Win32.RegistryKey
            'Bug fix #TW-2981
            appRegistryKey = Renvarex.ProcessNavigator.Common.Activation.mdlMain.GetActivationRegistryKey

            Dim Win32_Id As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim strUserID As String = Win32_Id.User.Value
            strUserID = strUserID.ToUpper
            ' The value is stored encrypted with the upper-cased SID of the current Windows user,
            ' which is why the getter decrypts with that SID.
            RegistryInterface.WriteValue(appRegistryKey, "", "UniqueReference", EncryptString(Value, strUserID))
        End Set
    End Property

    ''' <summary>
    ''' Rijndael with a 128-bit block and PKCS7 padding, using the library's default CBC mode. The
    ''' 16-byte key comes from the MD5 hash computed by the callers.
    ''' </summary>
    Private Shared Function GetAlgorithm() As SymmetricAlgorithm
        Dim Alg As SymmetricAlgorithm = New RijndaelManaged

        Alg.Padding = PaddingMode.PKCS7
        Alg.BlockSize = 128

        Return Alg
    End Function

    ''' <summary>
    ''' A fixed 16-byte IV matching the 128-bit block size; EncryptString and DecryptString both use
    ''' it, so they must stay in step.
    ''' </summary>
    Private Shared mbteIV() As Byte = New Byte() {&H9F, &H8C, &H82, &HC9, &H1, &H79, &H72, &HF2, _
                                                 &H5F, &H8F, &HD2, &H69, &HEF, &H9D, &H10, &H7E}
    Private Const c_mchrDelimiter As Char = ";"c

    ''' <summary>
    ''' Appended to the processor ID to form the key in DecryptUniqueRef.
    ''' </summary>
    Private mSSKey As String = "<SERIAL-KEY-SUFFIX>"

    ''' <summary>
    ''' Output format: 32 lowercase hex characters of the plaintext's MD5 hash, followed by the
    ''' ciphertext in hex. For example, a 3-character plaintext pads to one 16-byte block, giving 32
    ''' + 32 = 64 characters.
    ''' </summary>
    Private Shared Function EncryptString(ByVal strString As String, ByVal strKey As String) As String
        Try
            ' Get the algorithm to use
            Dim Alg As RijndaelManaged = CType(GetAlgorithm(), RijndaelManaged)

            ' Get the key
            Dim HashProvider As New MD5CryptoServiceProvider
            Dim ASCIIEncoder As New ASCIIEncoding
            ' Any key string, of any length, hashes to 16 bytes, which becomes a 128-bit key.
            Dim bytKey As Byte() = HashProvider.ComputeHash(ASCIIEncoder.GetBytes(strKey))

            ' Create encryptor
            Dim Encryptor As ICryptoTransform = Alg.CreateEncryptor(bytKey, mbteIV)

            ' Create the hash value
            Dim bytHash As Byte() = HashProvider.ComputeHash(ASCIIEncoder.GetBytes(strString))

            ' Add the encrypted hash to the string
            Dim StringBuilder As New StringBuilder

            ' Hex-encoding the hash gives exactly 32 characters, the fixed prefix length
            ' DecryptString skips and then checks.
            Dim intLBound As Integer = bytHash.GetLowerBound(0)
            Dim intUBound As Integer = bytHash.GetUpperBound(0)
            For I As Integer = intLBound To intUBound
                StringBuilder.Append(bytHash(I).ToString("x2"))
            Next

            Dim strHash As String = StringBuilder.ToString

            ' Convert source string to byte array
            Dim bytSource As Byte() = ASCIIEncoder.GetBytes(strString)

            ' Encrypt it
            Dim msEncrypted As New System.IO.MemoryStream
            Dim csEncrypted As New CryptoStream(msEncrypted, Encryptor, CryptoStreamMode.Write)
            csEncrypted.Write(bytSource, 0, bytSource.Length)
            ' FlushFinalBlock writes the last padded block; without it the final bytes would be
            ' missing from msEncrypted.
            csEncrypted.FlushFinalBlock()
            csEncrypted.Close()
            csEncrypted.Dispose()

            Dim bytEncrypted() As Byte = msEncrypted.ToArray

            msEncrypted.Close()
            msEncrypted.Dispose()

            'Get the encrypted string
            StringBuilder = New StringBuilder()

            intLBound = bytEncrypted.GetLowerBound(0)
            intUBound = bytEncrypted.GetUpperBound(0)
            For I As Integer = intLBound To intUBound
                StringBuilder.Append(bytEncrypted(I).ToString("x2"))
            Next

            'Return the hash with the encrypted string
            Return strHash & StringBuilder.ToString

        Catch ex As Exception
            ' Every failure reaches callers as CryptographicException, which is the only type they
            ' catch.
            Throw New CryptographicException("An unknown Error occurred during Encryption", ex)
        End Try
    End Function

    ''' <summary>
    ''' Reverses EncryptString: decodes the hex after the 32-character hash prefix, decrypts it,
    ''' recomputes the MD5 hash of the plaintext and compares it with the prefix. A wrong key or
    ''' altered text raises CryptographicException.
    ''' </summary>
    Private Shared Function DecryptString(ByVal strString As String, ByVal strKey As String) As String
        Try
            Dim strResult As String = ""
            Dim Alg As RijndaelManaged = CType(GetAlgorithm(), RijndaelManaged)

            ' Get the key
            Dim HashProvider As New MD5CryptoServiceProvider
            Dim ASCIIEncoder As New ASCIIEncoding
            Dim bytKey As Byte() = HashProvider.ComputeHash(ASCIIEncoder.GetBytes(strKey))

            ' Create encryptor
            Dim Decryptor As ICryptoTransform = Alg.CreateDecryptor(bytKey, mbteIV)

            ' Convert string to Byte array
            Dim bytEncrypted() As Byte = Nothing
            Dim I As Integer = 0

            ' Bytes are read two hex digits at a time from index 32. Input with no characters past
            ' the prefix leaves bytEncrypted as Nothing, which makes the MemoryStream constructor
            ' throw; that error is wrapped below.
            For X As Integer = 32 To strString.Length - 1 Step 2
                ReDim Preserve bytEncrypted(I)
                bytEncrypted(I) = Convert.ToInt32((strString(X)) & (strString(X + 1)), 16)
                I += 1
            Next

            ' Decrypt byte array
            Dim msDecrypted As New System.IO.MemoryStream(bytEncrypted)
            Dim csDecrypted As New CryptoStream(msDecrypted, Decryptor, CryptoStreamMode.Read)
            ' The buffer holds 4097 bytes, but reads request 4096 at a time, looping until Read
            ' returns 0.
            Dim bytRead() As Byte = New Byte(4096) {}
            Dim msOutput As New System.IO.MemoryStream

            Dim intRead As Integer
            Do
                intRead = csDecrypted.Read(bytRead, 0, 4096)
                If (intRead > 0) Then msOutput.Write(bytRead, 0, intRead)
            Loop Until intRead = 0

            msOutput.Flush()

            Dim bytDecrypted() As Byte = msOutput.ToArray

            csDecrypted.Close()
            csDecrypted.Dispose()
            msDecrypted.Close()
            msDecrypted.Dispose()
            msOutput.Close()
            msOutput.Dispose()

            ' Get decrypted hash
            Dim strHash As String = strString.Substring(0, 32)

            ' Compute new hash and check it against the decrypted one
            Dim bytHash As Byte() = HashProvider.ComputeHash(bytDecrypted)
            Dim StringBuilder As New StringBuilder
            Dim intLBound As Integer = bytHash.GetLowerBound(0)
            Dim intUBound As Integer = bytHash.GetUpperBound(0)

            For J As Integer = intLBound To intUBound
                StringBuilder.Append(bytHash(J).ToString("x2"))
            Next

            ' The comparison ignores case, so an uppercase hash prefix is also accepted.
            If (String.Compare(strHash, StringBuilder.ToString, True) = 0) Then
                strResult = ASCIIEncoder.GetString(bytDecrypted)
            Else
                Throw New CryptographicException("MD5 Hash Mismatch")
            End If

            Return strResult
        Catch ex As Exception
            ' Padding errors from a wrong key, bad hex and hash mismatches all surface here as one
            ' CryptographicException type.
            Throw New CryptographicException("An unknown Error occurred during Decryption", ex)
        End Try
    End Function

    ''' <summary>
    ''' Defaults to DateTime.MinValue until a constructor or one of the check methods sets it.
    ''' </summary>
    Private mdteExpiry As Date
    Private mblnTrial As Boolean
    Private mblnIsValid As Boolean
    Private mblnMEActivated As Boolean
    Private mblnAEActivated As Boolean
    Private mblnMEPerpetual As Boolean
    Private mblnAEPerpetual As Boolean
    Private mblnAEOptionExcelInterface As Boolean
    Private mblnAEOptionProjectExport As Boolean
    Private mblnAEOptionVisioImport As Boolean
    ''' <summary>
    ''' Stays NotApplicable unless the string constructor reads a recognised type name, and none of
    ''' the other constructors change it.
    ''' </summary>
    Private _activationType As enumActivationType = enumActivationType.NotApplicable
    ''' <summary>
    ''' Set only by the Friend constructor. When it is non-empty, the UniqueReference getter returns
    ''' it without touching the registry.
    ''' </summary>
    Private mstrUniqueReference As String

End Class
