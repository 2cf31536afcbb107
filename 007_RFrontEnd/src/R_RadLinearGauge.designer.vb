Partial Class R_RadLinearGauge
End Class
