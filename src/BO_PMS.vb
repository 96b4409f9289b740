Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports torriZa.DAL
Imports System.Data.SqlClient
Imports torriZa.BO

''' <summary>
''' Hosts SOAP methods that return arrays of the parking data classes defined below.
''' </summary>
<System.Web.Services.WebService(Namespace:="http:'services.permits.example/")>
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)>
Public Class PSService
    Inherits System.Web.Services.WebService

#Region "GetParkingEvents"

    ''' <summary>
    ''' Delegates to BO_Payment with the starting event id and the number of events to read. The
    ''' Using block disposes the business object even when it throws. Exceptions are not caught
    ''' here, so they reach the caller as SOAP faults.
    ''' </summary>
    <WebMethod()>
    Public Function GetParkingEvents(startEvent As ULong, nmrOfEventsToRd As Integer) As ParkingEvent()
        Dim returnArray As ParkingEvent() = Nothing
        Using _objPayment As New BO_Payment
            returnArray = _objPayment.GetParkingEvents(startEvent, nmrOfEventsToRd)
        End Using
        Return returnArray
    End Function

#End Region

#Region "GetParkingSubsystems"

    <WebMethod()>
    Public Function GetParkingSubsystems() As ParkingMachines()
        Dim returnArray As ParkingMachines() = Nothing

        Return returnArray
    End Function

#End Region

#Region "GetCollectionData"

    <WebMethod()>
    Public Function GetCollectionData(collectionId As ULong, nmrOfCollections As Integer) As CashCollection()
        Dim returnArray As CashCollection() = Nothing

        Return returnArray
    End Function

#End Region

#Region "GetStatusData"

    <WebMethod()>
    Public Function GetStatusData(statusId As ULong, nmrOfStatusRecords As Integer) As StatusPDM()
        Dim returnArray As StatusPDM() = Nothing

        Return returnArray
    End Function

#End Region

End Class

#Region "Other data classes"

''' <summary>
''' One coin type and how many coins of it were counted; used inside CashCollection.
''' </summary>
Public Class Coin
    Public typeOfCoin As CoinType
    Public count As UInteger
End Class

''' <summary>
''' A payment machine with its location and coordinates, both kept as free text.
''' </summary>
Public Class ParkingMachines
    Public paymentMachineId As UInteger
    Public location As String
    Public GPSCoordinates As String
End Class

''' <summary>
''' One payment record. Because the members are plain public fields, each one serializes as an XML
''' element with its own name.
''' </summary>
Public Class ParkingEvent
    Public eventId As ULong
    Public paymentMachineId As UInteger
    Public paymentAmount As Decimal
    Public paymentDateAndTime As Date
    Public entryDateAndTime As Date
    Public duration As UInteger
    Public tariff As TariffTypes
    Public paymentType As PaymentTypes
    Public creditCardType As CreditCardTypes
    Public creditCardNumber As String
    Public machineNameAndTicketCount As ULong
    Public sourceType As Integer
    Public location As String
End Class

''' <summary>
''' One emptying of a payment machine's cash box, with the box's time window and the coins counted
''' per type.
''' </summary>
Public Class CashCollection
    Public collectionId As ULong
    Public paymentMachineId As UInteger
    Public auditId As UInteger
    Public collectorId As UInteger
    Public boxStartDateAndTime As Date
    Public boxEndDateAndTime As Date
    Public coinsCollected As Coin()
End Class

''' <summary>
''' A status record that ties a machine id to a status value and is keyed by its own statusId.
''' </summary>
Public Class StatusPDM
    Public statusId As ULong
    Public paymentMachineId As UInteger
    Public status As StatusTypes
End Class

#End Region
