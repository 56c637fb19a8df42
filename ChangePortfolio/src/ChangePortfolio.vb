Imports System.Threading

#Region "Global Module"
''' <summary>
''' Global variables/constants module
''' </summary>
Public Module GlobalModule

    Public Portfolios As String 'Portfolio strings
    Public SelectedIndex As Integer 'Selected Portfolio Index
    Public Properties As String
    Public PExcludeSL As Integer 'Property excluded from SL
    Public ChartHeight As Integer = 1 'Default Chart Height
    Public TimeRange As Integer = 2 '1 year 
    Public DataInterval As Integer = 1 'Daily bars
    'Portfolio strings array
    Public pstrings() As String = {"Financial P/L Only", "Uncovered Deliverable Positions Only", "Non-Dividend Paying Deliverable Positions Only", ClientModule.ExciseTax, "Deliverable Positions Only", ClientModule.MarketValue, "Non-Zero Deliverable Positions Only", ClientModule.RateOfReturn, ClientModule.AnnualizedRateOfReturn}

End Module

''' <summary>
''' Display names of the client's portfolio measures
''' </summary>
Public Module ClientModule

    Public Const ExciseTax As String = "Excise Tax Only"
    Public Const MarketValue As String = "Market Value Only"
    Public Const RateOfReturn As String = "Rate of Return Only"
    Public Const AnnualizedRateOfReturn As String = "Annualized Rate of Return Only"

End Module
#End Region

#Region "Thread Safe Invocation Class"
''' <summary>
''' Thread Safety class
''' </summary>
Public Class ThreadSafeInvocation
    ''' <summary>
    ''' Must match ShowStatus's signature so Invoke can call it back.
    ''' </summary>
    Delegate Sub _ShowStatus(ByVal frm As Form, ByVal text As String, ByVal ShowStatus As Boolean)

    ''' <summary>
    ''' Show the ErrorEventLog status
    ''' </summary>
    ''' <param name="CF">Form</param>
    ''' <param name="strMsg">Msg</param>
    ''' <param name="showStatus">Boolean value - show/hide the ErrorEventLog</param>
    Public Shared Sub ShowStatus(ByVal CF As Form, ByVal strMsg As String, ByVal showStatus As Boolean)
        If CF.InvokeRequired = True Then
            ' Re-enters this method on the form's UI thread and blocks the caller until it
            ' finishes.
            CF.Invoke(New _ShowStatus(AddressOf ThreadSafeInvocation.ShowStatus), CF, strMsg, showStatus)
        Else
            ' Late-bound call: any form passed in must have SetErrorEventLogStatus, or this fails
            ' at run time. The newline keeps each message on its own log line.
            CType(CF, Object).SetErrorEventLogStatus(strMsg + Environment.NewLine, showStatus)
        End If
    End Sub


End Class
#End Region
