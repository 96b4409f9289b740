' Carries one output record's values as plain read/write properties, with no methods, validation
' or database access of its own; other code fills and reads it. Value-type fields start at 0 or
' False, and string fields start as Nothing until assigned.
Imports torriZa.DAL
Imports System.Data.SqlClient

Namespace BO
Public Class BO_Output

    ''' <summary>
    ''' Starts at 0; the setter does no range check, so any integer is accepted.
    ''' </summary>
    Private _intOutputID As Integer
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intOutputID() As Integer
        Get
            Return _intOutputID
        End Get
        Set(ByVal Value As Integer)
            _intOutputID = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0, so this starts at 0 like the unassigned integer
    ''' fields.
    ''' </summary>
    Private _intOutputSrvRefID As Integer = Nothing
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intOutputSrvRefID() As Integer
        Get
            Return _intOutputSrvRefID
        End Get
        Set(ByVal Value As Integer)
            _intOutputSrvRefID = Value
        End Set
    End Property

    ''' <summary>
    ''' Also starts at 0, so a caller cannot tell an unset value from an explicit 0.
    ''' </summary>
    Private _intOutputSrvTypeID As Integer = Nothing
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intOutputSrvTypeID() As Integer
        Get
            Return _intOutputSrvTypeID
        End Get
        Set(ByVal Value As Integer)
            _intOutputSrvTypeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing, not an empty string, until a caller sets it.
    ''' </summary>
    Private _strOutputNotes As String
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property strOutputNotes() As String
        Get
            Return _strOutputNotes
        End Get
        Set(ByVal Value As String)
            _strOutputNotes = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False when never set.
    ''' </summary>
    Private _bitCrownCourtListing As Boolean
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property bitCrownCourtListing() As Boolean
        Get
            Return _bitCrownCourtListing
        End Get
        Set(ByVal Value As Boolean)
            _bitCrownCourtListing = Value
        End Set
    End Property


    ''' <summary>
    ''' Nothing on a Boolean means False, so this starts the same way as _bitCrownCourtListing.
    ''' </summary>
    Private _bitCustodyTimeLimitNeeded As Boolean = Nothing
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property bitCustodyTimeLimitNeeded() As Boolean
        Get
            Return _bitCustodyTimeLimitNeeded
        End Get
        Set(ByVal Value As Boolean)
            _bitCustodyTimeLimitNeeded = Value
        End Set
    End Property


    ''' <summary>
    ''' Plain integer, 0 until assigned.
    ''' </summary>
    Private _intAttendantID As Integer
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intAttendantID() As Integer
        Get
            Return _intAttendantID
        End Get
        Set(ByVal Value As Integer)
            _intAttendantID = Value
        End Set
    End Property


    ''' <summary>
    ''' Starts at 0 by the same Nothing-to-default rule as the other integer fields.
    ''' </summary>
    Private _intMandatoryServer As Integer = Nothing
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property intMandatoryServer() As Integer
        Get
            Return _intMandatoryServer
        End Get
        Set(ByVal Value As Integer)
            _intMandatoryServer = Value
        End Set
    End Property
End Class
End Namespace
