' Declares a managed view of the COM XMLHTTP request interface, so the program can open an HTTP
' request, add headers, send a body, and read the status and response text. Calls go through the
' native vtable in declaration order, so every member must keep its position; the gap members hold
' the slots of entries this view leaves out. Strings cross as BSTRs, and the three trailing open
' arguments and the send body cross as VARIANTs marked optional for COM. As with XMLHTTP
' generally, open must come before setRequestHeader and send, and status and responseText are read
' after send.
Imports sellaVan
Imports System.Runtime.InteropServices

Namespace Global.MSXML2
#Region "IXMLHTTPRequest"
''' <summary>
''' The GUID is the native interface identifier, and TypeIdentifier lets this local declaration
''' count as the same type as an equivalent definition in another assembly.
''' </summary>
<System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("ED8C108D-4349-11D2-91A4-00C04F7969E8"), System.Runtime.InteropServices.TypeIdentifier>
Public Interface IXMLHTTPRequest
    'HRESULT open(BSTR bstrMethod, BSTR bstrUrl,
    '             VARIANT varAsync, VARIANT bstrUser, VARIANT bstrPassword);
    <DispId(1)>
    Sub open(<Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> ByVal bstrMethod As String,
             <Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> ByVal bstrUrl As String,
             <Runtime.InteropServices.[In], Runtime.InteropServices.Optional, Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByVal varAsync As Object,
             <Runtime.InteropServices.[In], Runtime.InteropServices.Optional, Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByVal bstrUser As Object,
             <Runtime.InteropServices.[In], Runtime.InteropServices.Optional, Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByVal bstrPassword As Object)
    'HRESULT setRequestHeader([In] BSTR bstrHeader, [In] BSTR bstrValue);
    <DispId(2)>
    Sub setRequestHeader(<Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> ByVal bstrHeader As String,
                         <Runtime.InteropServices.[In], Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> ByVal bstrValue As String)
    ''' <summary>
    ''' Reserves the two vtable slots between setRequestHeader and send, where DispIds 3 and 4 are
    ''' not declared, so send and the later members still reach their native entries.
    ''' </summary>
    Sub _VtblGap1_2()
    ' HRESULT send([In, Optional] VARIANT varBody);
    <DispId(5)>
    Sub send(<Runtime.InteropServices.[In], Runtime.InteropServices.Optional, Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Struct)> ByVal varBody As Object)
    '      HRESULT abort();
    <DispId(6)>
    Sub abort()
    ' HRESULT status(
    '            [Out, Retval] long* plStatus
    '        );
    <DispId(7)>
    ReadOnly Property status() As Integer

    ' HRESULT statusText(
    '            [Out, Retval] BSTR* pbstrMessage
    '        );
    <DispId(8)>
    ReadOnly Property statusText() As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> String
    ''' <summary>
    ''' Reserves the single slot for the undeclared DispId 9, so responseText maps to its native
    ''' entry.
    ''' </summary>
    Sub _VtblGap2_1()
    ' HRESULT responseText(
    '            [Out, Retval] BSTR* pbstrBody
    '        );
    <DispId(10)>
    ReadOnly Property responseText() As <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> String
End Interface
#End Region
End Namespace
