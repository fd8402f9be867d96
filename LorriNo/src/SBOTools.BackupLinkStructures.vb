Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Partial Public Class SBOTools
    ''' <summary>
    ''' Assigning this structure copies InsID, but both copies keep the same colContractID
    ''' collection.
    ''' </summary>
    Public Structure structBackupLinkCustomerEquipmentCard
        Dim InsID As Integer
        ''' <summary>
        ''' Structure fields start as Nothing, so this Collection must be created before use.
        ''' </summary>
        Dim colContractID As Collection
    End Structure

    Public Structure structBackupLinkServiceContract_Line
        Dim InternalSerialNum As String
        Dim ManufacturerSerialNum As String
        Dim ItemCode As String
        ''' <summary>
        ''' Dates left unset keep the default Date.MinValue, so an unset date cannot be told apart
        ''' from that value.
        ''' </summary>
        Dim StartDate As Date
        Dim TerminationDate As Date
        Dim EndDate As Date
        ''' <summary>
        ''' Like the collections, this Hashtable starts as Nothing and is shared, not copied, when
        ''' the structure is assigned.
        ''' </summary>
        Dim Userfields As Hashtable
    End Structure

    Public Structure structBackupLinkServiceContract
        Dim ContractID As Integer
        Dim ContractType As SAPquadaTec.BoContractTypes
        Dim ContractLines As Collection
    End Structure

End Class
