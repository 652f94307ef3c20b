Partial Class ProjectItemDataSet
End Class
