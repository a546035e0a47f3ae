Namespace WebServiceTools.Utility

Partial Public Class Functions

    ''' <summary>
    ''' Serializes an account into 19 fields joined by "⌂", each encoded with stringClear. The field
    ''' order must match AccountReadArray index for index. The last field holds the subscription as
    ''' its own "~"-separated record from ProductsCreateString, so no subscription field may contain
    ''' "⌂". On an exception the fields written so far are returned.
    ''' </summary>
    Public Shared Function AccountCreateString(ByVal dataValue As Account.Interfaces.IAccount) As String
        Dim result As String = ""

        Try
            result &= stringClear(dataValue.Username) & "⌂"
            result &= stringClear(dataValue.FirstName) & "⌂"
            result &= stringClear(dataValue.LastName) & "⌂"
            result &= stringClear(dataValue.CompanyCode) & "⌂"
            result &= stringClear(dataValue.Email) & "⌂"
            ' Booleans, integers and dates are first turned to text by the Converters helpers, so
            ' their format is whatever those helpers produce. AccountReadArray must parse them
            ' back with the matching FromString methods.
            result &= stringClear(Converters.FromBoolean.ToString(dataValue.VerifiedEmail)) & "⌂"
            result &= stringClear(dataValue.Password) & "⌂"
            result &= stringClear(dataValue.Phone) & "⌂"
            result &= stringClear(Converters.FromBoolean.ToString(dataValue.VerifiedPhone)) & "⌂"
            result &= stringClear(Converters.FromInteger.ToString(dataValue.Level)) & "⌂"
            result &= stringClear(Converters.FromInteger.ToString(dataValue.LogLevel)) & "⌂"
            result &= stringClear(dataValue.EmployeeCode) & "⌂"
            result &= stringClear(Converters.FromDate.ToString(dataValue.CreationDate)) & "⌂"
            result &= stringClear(Converters.FromDateTime.ToString(dataValue.LastEdit)) & "⌂"
            result &= stringClear(Converters.FromDateTime.ToString(dataValue.LastLogin)) & "⌂"
            result &= stringClear(Converters.FromInteger.ToString(dataValue.TotalLogin)) & "⌂"
            result &= stringClear(dataValue.Language) & "⌂"
            result &= stringClear(Converters.FromBoolean.ToString(dataValue.Flag_TechSupport)) & "⌂"
            ' No "⌂" follows the subscription, so a full record splits into exactly 19 parts. The
            ' nested record passes through stringClear a second time here and keeps its own
            ' trailing "~".
            result &= stringClear(Functions.ProductsCreateString(dataValue.Subscription, "~"))

        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits the record on separator and hands the parts to AccountReadArray. If the split throws,
    ''' for example on a Nothing string, result is returned without any field having been read.
    ''' </summary>
    Public Shared Function AccountReadString(ByVal dataString As String, Optional ByVal separator As String = "⌂") As cytaVan.Account.Structures.ActiveAccount
        Dim result As cytaVan.Account.Structures.ActiveAccount

        Try
            result = AccountReadArray(dataString.Split(separator))
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds an account from parts in the order AccountCreateString writes them. Each index is
    ''' read only if the array is long enough, so a short array leaves the later fields as Clear set
    ''' them. An exception stops reading at the failing field and keeps the earlier ones.
    ''' </summary>
    Public Shared Function AccountReadArray(ByVal dataArray As String()) As cytaVan.Account.Structures.ActiveAccount
        Dim result As New cytaVan.Account.Structures.ActiveAccount

        ' Gives every field its cleared value first; fields missing from a short array end up with
        ' that value.
        result.Clear()
        Try
            ' indexVariable is the position of the next field. Advancing it after every optional
            ' read keeps each field at a fixed position even when a read is skipped.
            Dim indexVariable As Integer = 0

            If dataArray.Length > indexVariable Then result.Username = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.FirstName = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.LastName = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' Position 3 carries the CompanyCode written by AccountCreateString and is stored into
            ' Company.Code.
            If dataArray.Length > indexVariable Then result.Company.Code = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Email = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' Converters.FromString.ToBoolean reads back the text that
            ' Converters.FromBoolean.ToString produced in AccountCreateString. The same pairing
            ' holds for the integer, date and date-time fields below.
            If dataArray.Length > indexVariable Then result.VerifiedEmail = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Password = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Phone = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.VerifiedPhone = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Level = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.LogLevel = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.EmployeeCode = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.CreationDate = Converters.FromString.ToDate(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.LastEdit = Converters.FromString.ToDateTime(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.LastLogin = Converters.FromString.ToDateTime(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.TotalLogin = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Language = (Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Flag_TechSupport = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' Position 18 is the nested subscription. stringRebuild first decodes the whole
            ' "~"-joined text, then ProductsReadString splits it on "~" and decodes the numeric
            ' and date fields a second time. Its text fields, such as SerialNumber and LicenseKey,
            ' are taken as they come and are already decoded here.
            If dataArray.Length > indexVariable Then result.Subscription = (Functions.ProductsReadString(Functions.stringRebuild(dataArray(indexVariable)), "~"))

        Catch ex As Exception

        End Try

        Return result
    End Function



    ''' <summary>
    ''' Serializes a company into 33 fields in the order CompanyReadArray expects, each encoded with
    ''' stringClear and followed by "⌂". Because the last field also ends with "⌂", splitting gives
    ''' 34 parts, the last one empty. Numeric and Boolean values go through Converters before
    ''' encoding.
    ''' </summary>
    Public Shared Function CompanyCreateString(ByVal dataValue As Account.Interfaces.ICompany) As String
        Dim result As String = ""

        Try
            result &= Functions.stringClear(dataValue.Code) & "⌂"
            result &= Functions.stringClear(dataValue.ID) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.CustomerNumber)) & "⌂"
            result &= Functions.stringClear(dataValue.Description) & "⌂"
            result &= Functions.stringClear(dataValue.FirstName) & "⌂"
            result &= Functions.stringClear(dataValue.LastName) & "⌂"
            result &= Functions.stringClear(dataValue.VATNumber) & "⌂"
            result &= Functions.stringClear(dataValue.FiscalCode) & "⌂"
            result &= Functions.stringClear(dataValue.Email) & "⌂"
            result &= Functions.stringClear(dataValue.PEC) & "⌂"
            result &= Functions.stringClear(dataValue.UnivocalCode) & "⌂"
            result &= Functions.stringClear(dataValue.Address) & "⌂"
            result &= Functions.stringClear(dataValue.City) & "⌂"
            result &= Functions.stringClear(dataValue.Province) & "⌂"
            result &= Functions.stringClear(dataValue.ZIPCode) & "⌂"
            result &= Functions.stringClear(dataValue.Phone) & "⌂"
            result &= Functions.stringClear(dataValue.Fax) & "⌂"
            result &= Functions.stringClear(dataValue.Country) & "⌂"
            result &= Functions.stringClear(dataValue.Language) & "⌂"
            result &= Functions.stringClear(dataValue.Currency) & "⌂"
            result &= Functions.stringClear(dataValue.Logo) & "⌂"
            result &= Functions.stringClear(Converters.FromDate.ToString(dataValue.ActivationDate)) & "⌂"
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Flag_Disabled)) & "⌂"
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Flag_Suspended)) & "⌂"
            result &= Functions.stringClear(dataValue.Message) & "⌂"
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Flag_Terms)) & "⌂"
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Flag_Conditions)) & "⌂"
            result &= Functions.stringClear(Converters.FromBoolean.ToString(dataValue.Flag_Privacy)) & "⌂"
            result &= Functions.stringClear(dataValue.NightStartTime) & "⌂"
            result &= Functions.stringClear(dataValue.NightEndTime) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.CountingCode)) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.Reseller)) & "⌂"
            result &= Functions.stringClear(Converters.FromInteger.ToString(dataValue.Flag_Reseller)) & "⌂"
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits on separator and parses through CompanyReadArray. result starts as a new Company, so
    ''' an exception during the split returns that empty company rather than Nothing.
    ''' </summary>
    Public Shared Function CompanyReadString(ByVal dataString As String, Optional ByVal separator As String = "⌂") As Account.Interfaces.ICompany
        Dim result As New Account.Classes.Company

        Try
            result = CompanyReadArray(dataString.Split(separator))
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Restores the 33 fields by position, reading each only when the array reaches it. The
    ''' trailing empty part from CompanyCreateString is ignored, and a shorter array leaves the
    ''' later fields as a new Company has them. An exception stops at the failing field and returns
    ''' what was filled.
    ''' </summary>
    Public Shared Function CompanyReadArray(ByVal dataArray As String()) As Account.Interfaces.ICompany
        Dim result As New Account.Classes.Company

        Try
            Dim indexVariable As Integer = 0

            ' Every field is decoded with stringRebuild before use, reversing stringClear. The
            ' Boolean, date and integer fields are then parsed with the Converters.FromString
            ' helpers that match the writers in CompanyCreateString.
            If dataArray.Length > indexVariable Then result.Code = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.ID = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.CustomerNumber = Converters.FromInteger.ToString(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Description = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.FirstName = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.LastName = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.VATNumber = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.FiscalCode = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Email = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.PEC = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.UnivocalCode = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Address = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.City = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Province = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.ZIPCode = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Phone = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Fax = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Country = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Language = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Currency = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Logo = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            ' Position 21 is the activation date. Positions 22 to 27 hold the disabled, suspended,
            ' message, terms, conditions and privacy values in the order they are written.
            If dataArray.Length > indexVariable Then result.ActivationDate = Converters.FromString.ToDate(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Flag_Disabled = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Flag_Suspended = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Message = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Flag_Terms = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Flag_Conditions = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Flag_Privacy = Converters.FromString.ToBoolean(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' The night start and end times travel as text. A colon in them is carried as "}" by
            ' stringClear and restored here.
            If dataArray.Length > indexVariable Then result.NightStartTime = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.NightEndTime = Functions.stringRebuild(dataArray(indexVariable))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.CountingCode = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            If dataArray.Length > indexVariable Then result.Reseller = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))
            indexVariable += 1
            ' Position 32 is the last field read. Flag_Reseller is parsed as an integer, matching
            ' how CompanyCreateString writes it.
            If dataArray.Length > indexVariable Then result.Flag_Reseller = Converters.FromString.ToInteger(Functions.stringRebuild(dataArray(indexVariable)))

        Catch ex As Exception

        End Try

        Return result
    End Function

End Class


End Namespace
