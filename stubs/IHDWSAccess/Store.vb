' Stand-in for the hospital server behind IHDWSAccess, which can't be had: one in-process store of
' the server's records, kept as lists of the EMRS.DataModel classes and loaded from and saved to
' one XML file. Its path is the appSettings value IHDStoreFile, by default IHDStore.xml beside the
' program.
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization
Imports EMRS.DataModel

Namespace IHDWSAccess
    ''' <summary>The records of the server's database, as saved in the store file.</summary>
    <XmlRoot("IHDStore")>
    Public Class CIHDStoreData
        Public Property PatBasicInfos As New List(Of IHDPatBasicInfo)
        Public Property InPatBasicInfos As New List(Of IHDInPatBasicInfo)
        Public Property PatVisitInfos As New List(Of IHDPatVisitInfo)
        Public Property BedInfos As New List(Of IHDBedInfo)
        Public Property DeptInfos As New List(Of IHDDeptInfo)
        Public Property Dictionaries As New List(Of CIHDDictionaryRow)
        Public Property ClinicIndexDepts As New IHDDictAndLength With {.clsListDict = New List(Of IHDDict)}
        Public Property DrugStocks As New List(Of CIHDDrugStockRow)
        Public Property ClinicVSCharges As New List(Of CIHDClinicVSChargeRow)
        Public Property ClinicRecs As New List(Of IHDClinicRec)
        Public Property WaitQueueInfos As New List(Of IHDWaitQueueInfo)
        Public Property OutpPrescs As New List(Of IHDOutpPresc)
        Public Property OutpTreats As New List(Of IHDOutpTreat)
        Public Property OutpOrders As New List(Of IHDOutpOrder)
        Public Property DocOrders As New List(Of IHDDocOrder)
        Public Property DrugMixedInfos As New List(Of IHDDrugMixedInfo)
        Public Property TimeLines As New List(Of IHDTimeLine)
        Public Property MRIndexStatuses As New List(Of CIHDMRIndexStatusRow)
        Public Property PathwayStatuses As New List(Of CIHDPathwayStatusRow)
        Public Property BusinessLogs As New List(Of CIHDBusinessLogRow)
        Public Property Clients As New List(Of IHDMessage.DataModel.IHDClientInfo)
        Public Property ActIndexInfos As New List(Of IHDActIndexInfo)
        Public Property Reminds As New List(Of IHDRemind)
    End Class

    ''' <summary>A dictionary (GetCodeConfig) under its coding index.</summary>
    Public Class CIHDDictionaryRow
        Public Property eOuterCodingIndex As IHDEnumOuterCodingIndex
        Public Property clsCodeConfig As IHDCodeConfig
    End Class

    ''' <summary>The drug dictionary of one drug stock.</summary>
    Public Class CIHDDrugStockRow
        Public Property strDrugStock As String
        Public Property clsDict As IHDDictAndLength
    End Class

    ''' <summary>A charge item priced for one clinic item and charge type.</summary>
    Public Class CIHDClinicVSChargeRow
        Public Property strChargeType As String
        Public Property eClinicItemClass As IHDEnumClinicItemClass
        Public Property strItemCode As String
        Public Property clsCharge As IHDClinicVSCharge
    End Class

    Public Class CIHDMRIndexStatusRow
        Public Property strPatientID As String
        Public Property nVisitID As Integer
        Public Property eStatus As IHDEnumMRIndexStatus
    End Class

    Public Class CIHDPathwayStatusRow
        Public Property strPatientID As String
        Public Property strVisitID As String
        Public Property strStatus As String
    End Class

    Public Class CIHDBusinessLogRow
        Public Property nBusinessType As Integer
        Public Property strPatientID As String
        Public Property strUser As String
        Public Property dtBegin As Date
        Public Property dtEnd As Nullable(Of Date)
        Public Property bSuccessed As Nullable(Of Boolean)
    End Class

    ''' <summary>The store: loaded on first use from the store file and saved after every write.</summary>
    Public NotInheritable Class CIHDStore
        Private Shared s_data As CIHDStoreData
        Private Shared s_strPath As String
        Private Shared ReadOnly s_lock As New Object

        Private Sub New()
        End Sub

        ''' <summary>The store file: appSettings IHDStoreFile, by default IHDStore.xml beside the program.</summary>
        Public Shared ReadOnly Property FilePath As String
            Get
                If s_strPath Is Nothing Then
                    Dim strSetting As String = Global.System.Configuration.ConfigurationManager.AppSettings("IHDStoreFile")
                    s_strPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, If(String.IsNullOrEmpty(strSetting), "IHDStore.xml", strSetting))
                End If
                Return s_strPath
            End Get
        End Property

        Public Shared ReadOnly Property Data As CIHDStoreData
            Get
                SyncLock s_lock
                    If s_data Is Nothing Then Load(FilePath)
                    Return s_data
                End SyncLock
            End Get
        End Property

        ''' <summary>Loads the store from strPath (an empty store where the file is missing); later saves go there.</summary>
        Public Shared Sub Load(ByVal strPath As String)
            SyncLock s_lock
                s_strPath = strPath
                If File.Exists(strPath) Then
                    Using fs As FileStream = File.OpenRead(strPath)
                        s_data = DirectCast(New XmlSerializer(GetType(CIHDStoreData)).Deserialize(fs), CIHDStoreData)
                    End Using
                Else
                    s_data = New CIHDStoreData()
                End If
            End SyncLock
        End Sub

        Public Shared Sub Save()
            SyncLock s_lock
                Using fs As FileStream = File.Create(FilePath)
                    Dim xs As New XmlSerializer(GetType(CIHDStoreData))
                    xs.Serialize(fs, Data)
                End Using
            End SyncLock
        End Sub

        ''' <summary>
        ''' Whether a record fits a query: every property of the query that is set (not Nothing,
        ''' not an empty string, not a zero number or Date.MinValue) and that the record also has
        ''' must be equal on both.
        ''' </summary>
        Public Shared Function Matches(ByVal qry As Object, ByVal rec As Object) As Boolean
            For Each pq As PropertyInfo In qry.GetType().GetProperties()
                Dim pr As PropertyInfo = rec.GetType().GetProperty(pq.Name)
                If pr Is Nothing Then Continue For
                Dim v As Object = pq.GetValue(qry, Nothing)
                If Not IsSet(v) Then Continue For
                If Not Object.Equals(v, pr.GetValue(rec, Nothing)) Then Return False
            Next
            Return True
        End Function

        Private Shared Function IsSet(ByVal v As Object) As Boolean
            If v Is Nothing Then Return False
            If TypeOf v Is String Then Return CStr(v).Length > 0
            If TypeOf v Is Date Then Return CDate(v) <> Date.MinValue
            If TypeOf v Is Boolean OrElse v.GetType().IsEnum Then Return True
            If TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Decimal OrElse TypeOf v Is Double Then Return Convert.ToDecimal(v) <> 0
            Return True
        End Function

        ''' <summary>The records of a list that fit the query.</summary>
        Public Shared Function Find(Of T)(ByVal list As IEnumerable(Of T), ByVal qry As Object) As List(Of T)
            If qry Is Nothing Then Throw New CIHDWSException("查询条件为空")
            Return list.Where(Function(r) Matches(qry, r)).ToList()
        End Function

        ''' <summary>Copies every property of one record onto another of the same class (filling a caller's object in place).</summary>
        Public Shared Sub CopyTo(ByVal source As Object, ByVal target As Object)
            For Each p As PropertyInfo In source.GetType().GetProperties()
                If p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then p.SetValue(target, p.GetValue(source, Nothing), Nothing)
            Next
        End Sub

        ''' <summary>Puts items into a caller's list in place of what it held.</summary>
        Public Shared Sub Fill(Of T)(ByVal target As List(Of T), ByVal items As IEnumerable(Of T))
            target.Clear()
            target.AddRange(items)
        End Sub
    End Class

    ''' <summary>The error the server's service objects raise for a missing record or bad input.</summary>
    Public Class CIHDWSException
        Inherits Exception

        Public Sub New(ByVal strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class
End Namespace
