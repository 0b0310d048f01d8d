' Data types of the Crm_Service web reference (XML namespace http://tempuri.org/).
Imports System.Xml.Serialization

Namespace webref1
    ''' <summary>
    ''' XmlSerializer maps each public field to an XML element with the same name, so renaming a
    ''' field here breaks the match with the server's messages.
    ''' </summary>
    <XmlType([Namespace]:="http://tempuri.org/")> Public Class LoginResult
        Public userInfo As UserInfo
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")> Public Class UserInfo
        Public userID As String
        Public userFullName As String
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")> Public Class DescribeSObjectResult
        Public name As String
        Public fields() As Field
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")> Public Class Field
        Public nameField As String
        Public label As String
        Public label2 As String
        Public type As String
        Public ismust As String
        ''' <summary>
        ''' A Boolean whose element is missing from the response keeps False.
        ''' </summary>
        Public edit_visibility As Boolean
        Public view_visibility As Boolean
        Public editLocation As String
        Public areaName As String
        Public updateable As Boolean
        Public createable As Boolean
        Public picklistValues() As String
        Public showWidth As String
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")> Public Class sObject
        Public ID As String
        Public ObjectName As String
        ''' <summary>
        ''' A record travels as its object name, its ID and string name/value pairs in fields.
        ''' </summary>
        Public fields() As sobjectField
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")> Public Class sobjectField
        Public fieldname As String
        Public fieldvalue As String
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")> Public Class SaveResult
        Public success As Boolean
        Public ID As String
        ''' <summary>
        ''' Array elements that are absent from the XML deserialize to Nothing rather than to an
        ''' empty array, so errors may be Nothing.
        ''' </summary>
        Public errors() As Errors
    End Class

    <XmlType([Namespace]:="http://tempuri.org/")> Public Class Errors
        Public message As String
    End Class
End Namespace
