Imports System.Net.NetworkInformation

Public Module basNetwork

    'ネットワーク通信量(アダプタ毎)
    Public Structure pinfNetworkVolume
        Public strMAC As String
        Public dblSendMB As Double
        Public dblReceivedMB As Double
        Public dblSendPercent As Double
        Public dblReceivedPercent As Double
    End Structure

    Private Structure minfCounter
        Public lngSent As Long
        Public lngReceived As Long
        Public datRead As Date
    End Structure

    Private mCounter As New Dictionary(Of String, minfCounter)

    ''' <summary>
    ''' MB per second sent and received by each adapter that is up, the loopback aside, since the
    ''' previous call (0 on the first), and their share of the adapter's speed in percent.
    ''' </summary>
    Public Function pGetNetDataVolume() As IList
        Dim lstRet As New List(Of pinfNetworkVolume)
        Dim datNow As Date = Now
        For Each objNic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If objNic.OperationalStatus <> OperationalStatus.Up OrElse objNic.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
            Dim infVolume As New pinfNetworkVolume
            Dim infNow As New minfCounter
            Dim objStat As IPv4InterfaceStatistics = objNic.GetIPv4Statistics()
            infVolume.strMAC = objNic.GetPhysicalAddress().ToString()
            infNow.lngSent = objStat.BytesSent
            infNow.lngReceived = objStat.BytesReceived
            infNow.datRead = datNow
            If mCounter.ContainsKey(objNic.Id) Then
                Dim infPrev As minfCounter = mCounter(objNic.Id)
                Dim dblSec As Double = (datNow - infPrev.datRead).TotalSeconds
                If dblSec > 0 Then
                    infVolume.dblSendMB = (infNow.lngSent - infPrev.lngSent) / dblSec / 1024 / 1024
                    infVolume.dblReceivedMB = (infNow.lngReceived - infPrev.lngReceived) / dblSec / 1024 / 1024
                End If
            End If
            ' Speed is in bits per second; an unknown speed leaves the percentages at 0.
            If objNic.Speed > 0 Then
                infVolume.dblSendPercent = infVolume.dblSendMB * 1024 * 1024 * 8 / objNic.Speed * 100
                infVolume.dblReceivedPercent = infVolume.dblReceivedMB * 1024 * 1024 * 8 / objNic.Speed * 100
            End If
            mCounter(objNic.Id) = infNow
            lstRet.Add(infVolume)
        Next
        Return lstRet
    End Function

End Module
