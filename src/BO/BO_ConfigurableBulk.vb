Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports torriZa.DAL
Imports System.Xml

Namespace BO


    ''' <summary>
    ''' Stateless apart from the disposal flag. Each call to parseXMLAndUpdateFields or
    ''' executeFieldUpdate stands on its own, and disposing releases nothing.
    ''' </summary>
    Public Class BO_ConfigurableBulk
        Implements IDisposable

#Region "member Data"
        Dim disposedValue As Boolean = False        ' To detect redundant calls
#End Region




#Region "Public function"

        ''' <summary>
        ''' Walks the param elements in document order and drops the last character of each one's
        ''' first attribute to pick a case, so "ObjectID" becomes "ObjectI" and "FieldType1" becomes
        ''' "FieldType". The ObjectI param sets the object ID that every later update uses. Each
        ''' FieldType param must be followed by two params whose second attributes give the
        ''' procedure name and the value. Each update's outcome is appended with "&lt;br/&gt;", so a
        ''' successful update adds only the break.
        ''' </summary>
        Public Function parseXMLAndUpdateFields(ByVal strConfigXML As String) As String
            Dim strResult As String = String.Empty
            Dim strFieldIdx As String
            Dim strFieldType As String
            Dim strFieldValue As String
            Dim strUpdateSP As String
            ' Held as a string but passed to an Integer parameter. A FieldType group read before
            ' any ObjectI param therefore fails the conversion, lands in the Catch below and ends
            ' the loop.
            Dim intObjectID As String = String.Empty


            If Not String.Compare(strConfigXML, String.Empty) Then
                Try
                    Dim xmlConfig As New XmlDocument()
                    xmlConfig.XmlResolver = Nothing
                    xmlConfig.LoadXml(strConfigXML)

                    Dim xmlNaviagator As XPath.XPathNavigator = xmlConfig.CreateNavigator()
                    Dim NodeIter As XPath.XPathNodeIterator = Nothing


                    NodeIter = xmlNaviagator.Select("/ParamBlock/param")

                    While (NodeIter.MoveNext())
                        ' Cloned so that moving across attributes leaves the iterator's own
                        ' position untouched.
                        Dim Navigator As XPath.XPathNavigator = NodeIter.Current.Clone()
                        Navigator.MoveToFirstAttribute()
                        ' An empty first attribute makes Substring throw, which also ends
                        ' processing through the Catch.
                        strFieldIdx = Navigator.Value.Substring(0, Navigator.Value.Length - 1)
                        Select Case strFieldIdx
                            Case "ObjectI"
                                Navigator.MoveToNextAttribute()
                                intObjectID = Navigator.Value
                            Case "FieldType"
                                Navigator.MoveToNextAttribute()
                                strFieldType = Navigator.Value

                                ' The next two params are consumed here, so the outer MoveNext
                                ' resumes after the value param instead of treating those params
                                ' as new cases.
                                NodeIter.MoveNext()
                                ''get the Update SP 
                                Navigator = NodeIter.Current.Clone()
                                Navigator.MoveToFirstAttribute()
                                Navigator.MoveToNextAttribute()
                                strUpdateSP = Navigator.Value

                                ''get the Field Value
                                NodeIter.MoveNext()
                                Navigator = NodeIter.Current.Clone()
                                Navigator.MoveToFirstAttribute()
                                Navigator.MoveToNextAttribute()
                                strFieldValue = Navigator.Value
                                ''everything is read , so we can execute the update
                                strResult = strResult + executeFieldUpdate(intObjectID, strFieldType, strUpdateSP, strFieldValue) + "<br/>"
                        End Select
                    End While

                Catch ex As Exception
                    ' Results from updates that already ran are kept, and the exception message is
                    ' appended after them.
                    strResult = strResult + ex.Message + "<br/>"

                End Try
            End If
            Return strResult
        End Function


        ''' <summary>
        ''' Runs the named procedure with the object ID, field type and value. The scalar it returns
        ''' is overwritten, so success yields an empty string and any failure yields the exception
        ''' message.
        ''' </summary>
        Public Function executeFieldUpdate(ByVal intTicketID As Integer, _
                                        ByVal strFieldType As String, _
                                        ByVal strUPdateSP As String, _
                                        ByVal strFieldValue As String) As String
            Dim strResult As String

            Try
                Dim params(2) As SqlParameter
                params(0) = New SqlParameter("@intObjectID", SqlDbType.Int)
                params(0).Value = intTicketID
                ' SqlClient truncates longer input strings to the declared sizes of 20 and 100
                ' characters.
                params(1) = New SqlParameter("@strFieldType", SqlDbType.NVarChar, 20)
                params(1).Value = strFieldType
                params(2) = New SqlParameter("@strFieldValue", SqlDbType.NVarChar, 100)
                params(2).Value = strFieldValue

                strResult = CStr(SqlHelper.ExecuteScalar(BO_Common.strConnStr, CommandType.StoredProcedure, strUPdateSP, params))
                strResult = String.Empty

            Catch ex As Exception
                strResult = ex.Message
            End Try
            Return strResult
        End Function


#End Region
#Region "public function"

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            disposedValue = True
        End Sub

        ''' <summary>
        ''' Delegates to the overridable overload so subclasses can extend cleanup. The class
        ''' declares no finalizer, so SuppressFinalize has nothing to skip.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class


End Namespace
