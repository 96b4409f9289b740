' Holds application-wide settings read once from appSettings into shared fields and exposes them
' through shared read-only properties, alongside a few shared mutable values (an online user
' count, a session list and a last exception) that live as long as the app domain. The connection
' string does not come from config: strConnStr reads a per-request value stored in
' HttpContext.Current.Items under the _DB_ key. BO_TaxType depends on that, so its queries only
' work inside a request where that item has been set. BO_TaxType calls one stored procedure
' through SqlHelper, selecting what it does with the @nvOperation parameter, and returns the first
' result table.
Imports System.Security.Permissions
Imports System.Web.Security
Imports System.Collections
Imports System.Collections.Generic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Configuration
Imports System.Web
Imports System.Xml.Serialization

Namespace BO
Public Class BO_Common
    Implements IDisposable

    ''' <summary>
    ''' These are keys into HttpContext.Current.Items. strConnStr reads the value stored under _DB_.
    ''' </summary>
    Public Const _APP_ As String = "_app_"
    Public Const _DB_ As String = "_db_"
    Private Shared _strDefaultLocalization As String
    Private Shared _strCodeBasePath As String
    Private Shared _strAppName As String
    Private Shared _intSleepDuration As Integer
    Private Shared _intWatchDogDelay As Integer
    Private Shared _intDefaultSearchDays As Integer
    Private Shared _strTrialOrPaid As String
    Private Shared _strUserKey As String
    Private Shared _strServerKey As String
    Private Shared _strRegCodeKey As String
    Private Shared _intSlideshowInterval As Integer
    Private Shared _longUsersOnline As Long
    Private Shared _strSessionsDictionary As IList
    Private Shared _objExc As Exception
    Private Shared _intResolution As Integer

    ''' <summary>
    ''' Runs once, before first use of any shared member. Settings are read in this order. A missing
    ''' or non-numeric value for a numeric setting leaves that setting at 0, and the settings after it
    ''' are still read.
    ''' </summary>
    Shared Sub New()

        ' Any exception is swallowed. Fields read after the failing step keep their defaults, and
        ' if the failure comes before the session list is created, that list stays Nothing.
        Try

            _strDefaultLocalization = System.Configuration.ConfigurationManager.AppSettings("DefaultLocalization")
            _strCodeBasePath = System.Configuration.ConfigurationManager.AppSettings("CodeBasePath")
            _strAppName = System.Configuration.ConfigurationManager.AppSettings("AppName")
            Integer.TryParse(System.Configuration.ConfigurationManager.AppSettings("SleepDuration"), _intSleepDuration)
            Integer.TryParse(System.Configuration.ConfigurationManager.AppSettings("WatchDogDelay"), _intWatchDogDelay)
            Integer.TryParse(System.Configuration.ConfigurationManager.AppSettings("DefaultSearchDays"), _intDefaultSearchDays)
            _strTrialOrPaid = System.Configuration.ConfigurationManager.AppSettings("TrialOrPaid")
            _strUserKey = System.Configuration.ConfigurationManager.AppSettings("UserKey")
            _strServerKey = System.Configuration.ConfigurationManager.AppSettings("ServerKey")
            _strRegCodeKey = System.Configuration.ConfigurationManager.AppSettings("RegCodeKey")
            ' The setting string is parsed into the Integer field. For example, "5000"
            ' becomes 5000, and a missing or non-numeric value leaves 0.
            Integer.TryParse(System.Configuration.ConfigurationManager.AppSettings("SlideshowInterval"), _intSlideshowInterval)
            ' Creating the list here means strSessionDictionary starts empty rather than Nothing.
            _strSessionsDictionary = New List(Of String)
            Integer.TryParse(System.Configuration.ConfigurationManager.AppSettings("Resolution"), _intResolution)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns whatever the current request stored under _DB_, converted to String. Nothing or an
    ''' empty value raises ArgumentException. Outside a request HttpContext.Current is Nothing, so
    ''' reading Items fails before that check is reached.
    ''' </summary>
    Public Shared ReadOnly Property strConnStr() As String
        Get

            Dim appName As String = HttpContext.Current.Items(_DB_)

            If String.IsNullOrEmpty(appName) Then
                Throw New ArgumentException("Invalid application name.")
            End If
            Return appName

        End Get
    End Property

    Public Shared ReadOnly Property strDefaultLocalization() As String
        Get
            Return _strDefaultLocalization
        End Get

    End Property
    Public Shared ReadOnly Property strAppName() As String
        Get
            Return _strAppName
        End Get

    End Property
    Public Shared ReadOnly Property strCodeBasePath() As String
        Get
            Return _strCodeBasePath
        End Get

    End Property
    Public Shared ReadOnly Property intSleepDuration() As Integer
        Get
            Return _intSleepDuration
        End Get

    End Property

    Public Shared ReadOnly Property intWatchDogDelay() As Integer
        Get
            Return _intWatchDogDelay
        End Get

    End Property

    Public Shared ReadOnly Property intDefaultSearchDays() As Integer
        Get
            Return _intDefaultSearchDays
        End Get

    End Property

    Public Shared ReadOnly Property strTrialOrPaid() As String
        Get
            Return _strTrialOrPaid
        End Get

    End Property


    Public Shared ReadOnly Property strUserKey() As String
        Get
            Return _strUserKey
        End Get

    End Property


    Public Shared ReadOnly Property strServerKey() As String
        Get
            Return _strServerKey
        End Get

    End Property


    Public Shared ReadOnly Property strRegCodeKey() As String
        Get
            Return _strRegCodeKey
        End Get

    End Property

    Public Shared ReadOnly Property intSlideshowInterval() As String
        Get
            Return _intSlideshowInterval
        End Get

    End Property

    ''' <summary>
    ''' Holds one value per app domain, shared by every request and session that reads or sets it.
    ''' </summary>
    Public Shared Property longUsersOnline() As Long
        Get
            longUsersOnline = _longUsersOnline
        End Get
        Set(ByVal value As Long)
            _longUsersOnline = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is typed IList. The getter's implicit conversion to List(Of String)
    ''' succeeds because the shared constructor stores a List(Of String) there.
    ''' </summary>
    Public Shared Property strSessionDictionary() As List(Of String)
        Get
            strSessionDictionary = _strSessionsDictionary
        End Get
        Set(ByVal value As List(Of String))
            _strSessionsDictionary = value
        End Set
    End Property


    ''' <summary>
    ''' Holds a single exception for the whole app domain; each assignment replaces the previous
    ''' one.
    ''' </summary>
    Public Shared Property ObjException() As Exception
        Get
            ObjException = _objExc
        End Get
        Set(ByVal value As Exception)
            _objExc = value
        End Set
    End Property


    Public Shared ReadOnly Property intResolution() As Integer
        Get
            Return _intResolution
        End Get

    End Property


#Region " IDisposable Support "

    Private disposedValue As Boolean
    ''' <summary>
    ''' Only sets the flag; no connection or other resource is released here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region
End Class

''' <summary>
''' Wraps tax type queries on the [dbo].[GTKT_SP_TaxType] procedure. intOrganizationId must be set
''' before getTaxTypeListByOrgId is called, otherwise the query runs with 0.
''' </summary>
Public Class BO_TaxType
    Implements IDisposable


    Private _intOrganizationId As Integer

    Property intOrganizationId() As Integer
        Get
            intOrganizationId = _intOrganizationId
        End Get
        Set(ByVal value As Integer)
            _intOrganizationId = value
        End Set
    End Property

#Region "Get list of Tax Type"

    ''' <summary>
    ''' Sends operation "GETALL" together with the stored organization id and returns the first
    ''' table of the resulting dataset.
    ''' </summary>
    Public Function getTaxTypeListByOrgId() As DataTable
        Dim prmArray(1) As SqlParameter
        prmArray(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "GETALL"
        prmArray(1) = New SqlParameter("@intOrganizationId", SqlDbType.NVarChar, 50)
        prmArray(1).Value = _intOrganizationId

        Dim DtArb As DataTable = Nothing

        ' BO_Common.strConnStr is evaluated first and can throw when the request carries no _DB_
        ' value. Indexing Tables(0) throws if the procedure returns no result set.
        DtArb = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_TaxType]", prmArray).Tables(0)
        prmArray = Nothing
        getTaxTypeListByOrgId = DtArb
    End Function

    ''' <summary>
    ''' Does not use intOrganizationId. The procedure is given only the ticket id, under the
    ''' "getTaxTypesBasedOnUserOrganisations" operation.
    ''' </summary>
    Public Function getTaxTypeListByTicketId(ByVal intTicketID As Integer) As DataTable
        Dim prmArray(1) As SqlParameter
        prmArray(0) = New SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getTaxTypesBasedOnUserOrganisations"

        prmArray(1) = New SqlParameter("@intTicketID", SqlDbType.Int)
        prmArray(1).Value = intTicketID

        Dim DtArb As DataTable

        DtArb = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_TaxType]", prmArray).Tables(0)
        prmArray = Nothing

        Return DtArb

    End Function

#End Region

#Region " IDisposable Support "

    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        disposedValue = True

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
End Namespace
