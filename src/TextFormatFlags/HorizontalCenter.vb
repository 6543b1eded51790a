' Declares an empty Friend class HorizontalCenter inside a TextFormatFlags namespace.
Namespace TextFormatFlags
Friend Class HorizontalCenter
End Class
End Namespace
