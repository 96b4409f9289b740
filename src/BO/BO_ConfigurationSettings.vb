' Looks up per-organisation and per-attendant settings, each through one call to the stored
' procedure [dbo].[GTKT_SP_Configuration]. Each call sends an @nvOperation string that picks the
' query, plus a single key parameter. Apart from isPermitNumberAutoGenerate, every lookup reads
' its key from a field, so callers set intOrganisationId or intAttendantId before calling. Scalar
' getters return their value directly. The two reader-based Subs instead fill nvPermitPrefix,
' nvPermitNumPattern and, in one case, bitManualGen, which the caller reads back through the
' properties afterwards.
Namespace BO
Public Class BO_ConfigurationSettings
    Implements IDisposable

#Region "Properties Declaration"
    Private _intAttendantId As Integer
    Private _intOrganisationId As Integer
    ''' <summary>
    ''' Output field filled by getManualGenPrefixPatternByOrgId or getPatternPrefixByAttendentId; it
    ''' stays Nothing until one of them reads a row.
    ''' </summary>
    Private _nvPermitPrefix As String
    Private _nvPermitNumPattern As String
    ''' <summary>
    ''' Set only by getManualGenPrefixPatternByOrgId, and False until then.
    ''' </summary>
    Private _bitManualGen As Boolean
#End Region


#Region "Properties Implementation"
    Public Property intAttendantId() As Integer
        Get
            Return Me._intAttendantId
        End Get
        Set(value As Integer)
            Me._intAttendantId = value
        End Set
    End Property

    Public Property intOrganisationId() As Integer
        Get
            Return Me._intOrganisationId
        End Get
        Set(value As Integer)
            Me._intOrganisationId = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this only changes the object; no method in the class writes it back to the database.
    ''' </summary>
    Public Property nvPermitPrefix() As String
        Get
            Return Me._nvPermitPrefix
        End Get
        Set(value As String)
            Me._nvPermitPrefix = value
        End Set
    End Property

    Public Property nvPermitNumPattern() As String
        Get
            Return Me._nvPermitNumPattern
        End Get
        Set(value As String)
            Me._nvPermitNumPattern = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a value only after getManualGenPrefixPatternByOrgId, because
    ''' getPatternPrefixByAttendentId leaves it untouched.
    ''' </summary>
    Public Property bitManualGen() As Boolean
        Get
            Return Me._bitManualGen
        End Get
        Set(value As Boolean)
            Me._bitManualGen = value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Shared shape of the scalar getters: build the operation name and the key, make one scalar
    ''' call, then convert the result to the return type. The operation text is how the procedure
    ''' tells lookups apart, so it must be changed on both sides together.
    ''' </summary>
    Public Function getDaysAfterExpiryByOrgId() As Integer
        ' A VB array declared with bound 1 has indices 0 and 1, so this holds exactly the two
        ' parameters.
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getDaysAfterExpiryByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        ' The result is converted implicitly to Integer; if the helper returns Nothing, the
        ' conversion yields 0.
        Dim intDaysAfterExpiry As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intDaysAfterExpiry
    End Function

    ''' <summary>
    ''' Same organisation-keyed shape as getDaysAfterExpiryByOrgId; only the operation name differs.
    ''' </summary>
    Public Function getServerTimeToleranceByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getServerTimeToleranceByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intServerTimeTolerance As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intServerTimeTolerance
    End Function

    ''' <summary>
    ''' Organisation-keyed; same conversion rules as getDaysAfterExpiryByOrgId.
    ''' </summary>
    Public Function getDaysToExpiryByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getDaysToExpiryByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intDaysToExpiry As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intDaysToExpiry
    End Function

    ''' <summary>
    ''' Organisation-keyed Integer scalar; a Nothing result becomes 0.
    ''' </summary>
    Public Function getWebUserIDByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getWebUserIDByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intUserId As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intUserId
    End Function

    Public Function getLocalizationValueByOrgId() As String
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getLocalizationValueByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId


        Dim strLocalizationValue As String = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return strLocalizationValue
    End Function

    ''' <summary>
    ''' Also keyed on intAttendantId, like getLocalizationValueByOrgId and getAssignmentDaysByOrgId,
    ''' whatever the name suggests.
    ''' </summary>
    Public Function getSearchDaysByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getSearchDaysByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId

        Dim SearchDays As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return SearchDays
    End Function

    ''' <summary>
    ''' Attendant-keyed despite the name; the result is converted to Integer.
    ''' </summary>
    Public Function getAssignmentDaysByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getAssignmentDaysByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId

        Dim intAssignmentDays As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intAssignmentDays
    End Function

    ''' <summary>
    ''' Unlike the Integer getters, this keeps the raw Object, so both a missing result and a
    ''' database NULL can fall back to the default list.
    ''' </summary>
    Public Function getWeekendDaysByOrgId() As String
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getWeekendDaysByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim obj As Object = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Dim intWeekendsDays As String = String.Empty
        ' Trace: Nothing gives "6,0", DBNull gives "6,0", and a stored " 5,6 " gives "5,6" after
        ' Trim.
        If Not IsNothing(obj) Then
            If IsDBNull(obj) Then
                intWeekendsDays = "6,0"
            Else
                intWeekendsDays = obj.ToString().Trim()
            End If
        Else
            intWeekendsDays = "6,0"
        End If
        Return intWeekendsDays
    End Function

    ''' <summary>
    ''' Attendant-keyed, with the result kept as Object so the Nothing case can be handled before
    ''' parsing.
    ''' </summary>
    Public Function getSiteIDByAttendantId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getSiteIDByAttendantID"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId

        Dim obj As Object = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        ' Nothing is replaced by 0, so no result gives site id 0. A DBNull result turns into an
        ' empty string, which Integer.Parse rejects with a FormatException.
        If obj Is Nothing Then obj = 0
        ' Example: a scalar of 12 becomes "12" and parses to 12.
        Dim intSiteId As Integer = Integer.Parse(obj.ToString())
        Return intSiteId
    End Function

    ''' <summary>
    ''' Attendant-keyed Integer scalar, converted implicitly like the organisation-keyed getters.
    ''' </summary>
    Public Function getDaysFromToByAttendantId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getDaysFromToByAttendantId"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId

        Dim intDaysFromTo As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        If intDaysFromTo = Nothing Then intDaysFromTo = 0
        Return intDaysFromTo
    End Function

    ''' <summary>
    ''' Same attendant-keyed pattern as getDaysFromToByAttendantId, with only the operation name
    ''' changed.
    ''' </summary>
    Public Function getRecordThresholdByAttendantId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getRecordThresholdByAttendantId"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId

        Dim intRecordThreshold As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        If intRecordThreshold = Nothing Then intRecordThreshold = 0
        Return intRecordThreshold
    End Function

    ''' <summary>
    ''' Fills three output fields from a result set instead of returning a value; read bitManualGen,
    ''' nvPermitPrefix and nvPermitNumPattern afterwards.
    ''' </summary>
    Public Sub getManualGenPrefixPatternByOrgId()
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getManualGenPrefixPatternByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Using reader As SqlClient.SqlDataReader = DAL.SqlHelper.ExecuteReader(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
            ' Each row overwrites the fields, so with several rows the last one wins; with no
            ' rows, the fields keep their earlier values.
            While reader.Read()
                ' The column value is converted to String before Boolean.Parse. A bit read as True
                ' becomes "True" and parses back to True.
                Me._bitManualGen = Boolean.Parse(reader("bit_PermitManualGen"))
                ' A DBNull in either text column cannot be converted to String, and the assignment
                ' throws.
                Me._nvPermitPrefix = reader("nv_PermitPrefix")
                Me._nvPermitNumPattern = reader("nv_PermitNumPattern")
            End While
        End Using
        prmArray = Nothing
    End Sub

    Public Function isPermitNumberAutoGenerate(intOrganisationId As Integer) As Boolean
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 100)
        prmArray(0).Value = "isPermitNumberAutoGenerate"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = intOrganisationId
        ' The scalar is converted to Boolean, so a Nothing result becomes False.
        Dim bitReturn As Boolean = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        prmArray = Nothing
        ' Inverts the stored flag. Example: a scalar of True returns False, while False or Nothing
        ' returns True.
        Return Not bitReturn
    End Function

    ''' <summary>
    ''' Attendant-keyed counterpart of getManualGenPrefixPatternByOrgId that fills only the prefix
    ''' and pattern. The same last-row-wins and no-row rules apply.
    ''' </summary>
    Public Sub getPatternPrefixByAttendentId()
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getPatternPrefixByAttendentId"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId

        Using reader As SqlClient.SqlDataReader = DAL.SqlHelper.ExecuteReader(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
            While reader.Read()
                Me._nvPermitPrefix = reader("nv_PermitPrefix")
                Me._nvPermitNumPattern = reader("nv_PermitNumPattern")
            End While
        End Using

    End Sub

    ''' <summary>
    ''' Attendant-keyed; the XML comes back as a String, or Nothing if the helper returns Nothing.
    ''' </summary>
    Public Function getMailMergeXMLByAttendentId() As String
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getMailMergeXMLByAttendentId"
        prmArray(1) = New SqlClient.SqlParameter("@intAttendantId", SqlDbType.Int)
        prmArray(1).Value = Me._intAttendantId


        Dim nv_MailMergeXML As String = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return nv_MailMergeXML
    End Function

    ''' <summary>
    ''' This getter and the next four are organisation-keyed Integer scalars that differ only in the
    ''' operation name sent.
    ''' </summary>
    Public Function getKioskUserIDByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getKioskUserIDByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intKioskUserID As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intKioskUserID
    End Function

    ''' <summary>
    ''' Organisation-keyed; a Nothing result becomes 0, like the other Integer getters.
    ''' </summary>
    Public Function getKioskPaymentTypeByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getKioskPaymentTypeByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intKioskPaymentType As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intKioskPaymentType
    End Function

    ''' <summary>
    ''' Organisation-keyed Integer scalar with the same conversion rules.
    ''' </summary>
    Public Function getADPPaymentTypeByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getADPPaymentTypeByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intADPPaymentType As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intADPPaymentType
    End Function

    ''' <summary>
    ''' Organisation-keyed Integer scalar with the same conversion rules.
    ''' </summary>
    Public Function getADPUserIDByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getADPUserIDByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intADPUserID As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intADPUserID
    End Function

    ''' <summary>
    ''' Organisation-keyed Integer scalar with the same conversion rules.
    ''' </summary>
    Public Function getWebPaymentTypeByOrgId() As Integer
        Dim prmArray(1) As SqlClient.SqlParameter
        prmArray(0) = New SqlClient.SqlParameter("@nvOperation", SqlDbType.NVarChar, 50)
        prmArray(0).Value = "getWebPaymentTypeByOrgId"
        prmArray(1) = New SqlClient.SqlParameter("@intOrganisationId", SqlDbType.Int)
        prmArray(1).Value = Me._intOrganisationId

        Dim intWebPaymentType As Integer = DAL.SqlHelper.ExecuteScalar(BO.BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_Configuration]", prmArray)
        Return intWebPaymentType
    End Function

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by Dispose but never read in the class, so every lookup still runs after disposal.
    ''' </summary>
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' The class holds no connection or reader between calls, so there is nothing to release here,
    ''' and the disposing argument makes no difference.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' The class declares no finalizer, so this call matters only to a derived class that adds
        ' one.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
