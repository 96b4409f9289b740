Imports System.Data.SqlClient
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports torriZa.BO
Imports torriZa.DAL
Imports System.Xml.Serialization


<System.Web.Services.WebService(Namespace:="http://www.ticketing.example/", Description:="This web service contains the function to get pvt issued count,sum of balance outstanding and sum of payment done.")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class PVTIssued
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Web service used to get pvt issued count,sum of balance outstanding and sum of payment done.")>
    Public Function getPVTIssued(ByVal dtFrom As Date, ByVal dtTo As Date) As String
        Dim params(1) As SqlParameter
        Dim ds As DataSet
        Dim objTran As New BO_Object

        params(0) = New SqlParameter("@dtFrom", SqlDbType.DateTime)
        params(0).Value = dtFrom

        params(1) = New SqlParameter("@dtTo", SqlDbType.DateTime)

        params(1).Value = dtTo

        Dim XMLStr As String = String.Empty

        ds = Nothing
        ds = SqlHelper.ExecuteDataset(BO_Common.strConnStr, CommandType.StoredProcedure, "[dbo].[GTKT_SP_PVTIssuediPhone]", params)

        ' GetXml writes the data without its schema, so clients must know the column layout in
        ' advance. An empty result still produces the dataset's root element.
        XMLStr = ds.GetXml

        Return XMLStr

    End Function

End Class
