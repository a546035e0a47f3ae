' Sync web service calls, each sharing its name with a CommandCodes constant. Every parameter and
' every result is a String, so the caller turns Booleans, dates and numbers into text and reads
' the reply back from text; the interface fixes no format for either. Each method ends with
' clientVersion, clientName and clientIP, which describe the calling client. Company calls name
' the firm by companyName, all device, user, record and notify calls use companyCode, and most
' account calls use username alone.
Namespace WebServiceTools
    Public Interface SyncServicesInterface
        ''' <summary>
        ''' Takes company identity and first-user details together; flagTerms, flagConditions and
        ''' flagPrivacy carry the three acceptances as strings.
        ''' </summary>
        Function CompanyRegister(companyName As String, companyVATNumber As String, userFirstName As String, userLastName As String, userEmail As String, userPassword As String, savePassword As String, flagTerms As String, flagConditions As String, flagPrivacy As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' Besides companyName, originalCompanyCode and username are passed as extra strings.
        ''' </summary>
        Function CompanyRead(companyName As String, originalCompanyCode As String, username As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' onlyActive and product arrive as text, so the caller picks their string form.
        ''' </summary>
        Function CompanyReadLicenses(companyName As String, onlyActive As String, product As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function AccountRegister(companyCode As String, userFirstName As String, userLastName As String, userEmail As String, userPassword As String, savePassword As String, flagPrivacy As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function AccountConfirm(username As String, password As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function AccountLogin(username As String, password As String, savePassword As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' Unlike AccountLogin, takes companyCode and a clientHash instead of a password.
        ''' </summary>
        Function AccountLoginStored(companyCode As String, username As String, clientHash As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function AccountResetPassword(username As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' Takes the current and the new password together, plus savePassword.
        ''' </summary>
        Function AccountConvert(username As String, password As String, newPassword As String, savePassword As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' purchaseDate is a string, so its date format is agreed outside this interface.
        ''' </summary>
        Function DeviceRegister(companyCode As String, serialNumber As String, deviceType As String, deviceDescription As String, purchaseDate As String, purchaseType As String, purchaseReseller As String, purchaseDocument As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function DeviceConfirm(companyCode As String, productCode As String, serialNumber As String, userID As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' deviceArray packs several devices into one string whose layout is not defined here.
        ''' </summary>
        Function DeviceConvert(companyCode As String, deviceArray As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function DeviceRead(companyCode As String, serialNumber As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' The connection fields, connType, addressType, port and address, are all strings.
        ''' </summary>
        Function DeviceSave(companyCode As String, serialNumber As String, index As String, description As String, connType As String, addressType As String, port As String, address As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' usersString packs the user set into one string; this interface does not define its
        ''' layout.
        ''' </summary>
        Function UsersSave(companyCode As String, usersString As String, unitFilter As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function UsersRead(companyCode As String, userFilter As String, activeFilter As String, unitFilter As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' One record, tied to a user by userBadge, with date and time as separate strings.
        ''' </summary>
        Function RecordsSaveSingle(companyCode As String, userBadge As String, terminal As String, device As String, recordDate As String, recordTime As String, recordMethod As String, recordInOut As String, clientVersion As String, clientName As String, clientIP As String) As String
        Function RecordsElabData(companyCode As String, clientVersion As String, clientName As String, clientIP As String) As String
        ''' <summary>
        ''' targetProduct and activeFilter are text, so the caller chooses their string form.
        ''' </summary>
        Function NotifyRead(companyCode As String, targetProduct As String, activeFilter As String, clientVersion As String, clientName As String, clientIP As String) As String
    End Interface
End Namespace
