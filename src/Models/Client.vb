' Describes a client for JSON exchange through Newtonsoft.Json: the name, the street, number,
' zipcode, city and country, the vat and coc numbers, the phone, the e-mail and a bank account.
' The JsonProperty on each property fixes a lowercase, underscore-separated key. Renaming a VB
' property leaves the JSON as it is, but changing an attribute name changes the wire format. Every
' field starts as Nothing, and UserData nests one instance under its client key.
Imports Newtonsoft.Json

Namespace Models
<JsonObject>
Public Class Client
    Private _name As String
    ''' <summary>
    ''' When incoming JSON lacks a key, the property keeps its default of Nothing, so each property
    ''' needs a null check before use.
    ''' </summary>
    <JsonProperty(PropertyName:="name")>
    Public Property Name As String
        Get
            Return Me._name
        End Get
        Set(value As String)
            Me._name = value
        End Set
    End Property

    Private _street_name As String
    <JsonProperty(PropertyName:="street_name")>
    Public Property Street_name() As String
        Get
            Return Me._street_name
        End Get
        Set(value As String)
            Me._street_name = value
        End Set
    End Property

    ''' <summary>
    ''' The street number is text, so values with letters appended, such as 12a, are kept as given.
    ''' </summary>
    Private _street_number As String
    <JsonProperty(PropertyName:="street_number")>
    Public Property Street_number() As String
        Get
            Return Me._street_number
        End Get
        Set(value As String)
            Me._street_number = value
        End Set
    End Property

    ''' <summary>
    ''' The zipcode is text, so leading zeros are kept; a zipcode of 01067 stored as a number would
    ''' become 1067.
    ''' </summary>
    Private _zipcode As String
    <JsonProperty(PropertyName:="zipcode")>
    Public Property Zipcode() As String
        Get
            Return Me._zipcode
        End Get
        Set(value As String)
            Me._zipcode = value
        End Set
    End Property

    Private _city As String
    <JsonProperty(PropertyName:="city")>
    Public Property City() As String
        Get
            Return Me._city
        End Get
        Set(value As String)
            Me._city = value
        End Set
    End Property

    Private _country As String
    <JsonProperty(PropertyName:="country")>
    Public Property Country() As String
        Get
            Return Me._country
        End Get
        Set(value As String)
            Me._country = value
        End Set
    End Property

    Private _vat_number As String
    <JsonProperty(PropertyName:="vat_number")>
    Public Property Vat_number() As String
        Get
            Return Me._vat_number
        End Get
        Set(value As String)
            Me._vat_number = value
        End Set
    End Property

    Private _coc_number As String
    <JsonProperty(PropertyName:="coc_number")>
    Public Property Coc_number() As String
        Get
            Return Me._coc_number
        End Get
        Set(value As String)
            Me._coc_number = value
        End Set
    End Property

    ''' <summary>
    ''' The phone is text, so a leading plus sign or zeros are kept as given.
    ''' </summary>
    Private _phone As String
    <JsonProperty(PropertyName:="phone")>
    Public Property Phone() As String
        Get
            Return Me._phone
        End Get
        Set(value As String)
            Me._phone = value
        End Set
    End Property

    Private _email As String
    <JsonProperty(PropertyName:="email")>
    Public Property Email() As String
        Get
            Return Me._email
        End Get
        Set(value As String)
            Me._email = value
        End Set
    End Property

    ''' <summary>
    ''' The bank account number is text, so no digits or letters are lost to numeric conversion.
    ''' </summary>
    Private _bank_account_number As String
    <JsonProperty(PropertyName:="bank_account_number")>
    Public Property Bank_account_number() As String
        Get
            Return Me._bank_account_number
        End Get
        Set(value As String)
            Me._bank_account_number = value
        End Set
    End Property

End Class
End Namespace
