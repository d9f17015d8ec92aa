Partial Public Class DeviceDashboardTouch3View

End Class
