Partial Public Class DeviceDashboardAGDMView

End Class
