' Declares XML-serializable enums for an active-or-inactive state and a license scope, plus the
' handler signature for a payment call's completion. They share names and XML namespace with the
' Store enums but are separate types.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace Payment

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/")>  _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225")>  _
    <System.SerializableAttribute()>  _
    Public Enum States

        Active

        Inactive
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/")>  _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225")>  _
    <System.SerializableAttribute()>  _
    Public Enum LicenseTypes

        PerAccount

        PerUser

        Unlimited
    End Enum

    ''' <summary>
    ''' Any method with this sender-and-arguments shape can be attached as the payment completion
    ''' handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MakePaymentCompletedEventHandler(ByVal sender As Object, ByVal e As MakePaymentCompletedEventArgs)

End Namespace
