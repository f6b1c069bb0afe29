Partial Public NotInheritable Class UC_PlayProgressBar
End Class
