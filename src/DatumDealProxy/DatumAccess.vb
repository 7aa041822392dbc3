Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace DatumDealProxy

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub DatumAccessCompletedEventHandler(ByVal sender As Object, ByVal e As DatumAccessCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub DatumAccess_dsCompletedEventHandler(ByVal sender As Object, ByVal e As DatumAccess_dsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub DatumFjToFjCompletedEventHandler(ByVal sender As Object, ByVal e As DatumFjToFjCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub DatumOpera2CompletedEventHandler(ByVal sender As Object, ByVal e As DatumOpera2CompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub DatumOpera3CompletedEventHandler(ByVal sender As Object, ByVal e As DatumOpera3CompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub DatumOperateCompletedEventHandler(ByVal sender As Object, ByVal e As DatumOperateCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub DatumParaExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As DatumParaExecuteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub GetDataSetCompletedEventHandler(ByVal sender As Object, ByVal e As GetDataSetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub GetHbjsCountCompletedEventHandler(ByVal sender As Object, ByVal e As GetHbjsCountCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub GetWj1DataSetCompletedEventHandler(ByVal sender As Object, ByVal e As GetWj1DataSetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub GetWj1TableCompletedEventHandler(ByVal sender As Object, ByVal e As GetWj1TableCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub GetXmDataSetCompletedEventHandler(ByVal sender As Object, ByVal e As GetXmDataSetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ServerOperCompletedEventHandler(ByVal sender As Object, ByVal e As ServerOperCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ServerParaCompletedEventHandler(ByVal sender As Object, ByVal e As ServerParaCompletedEventArgs)

End Namespace
