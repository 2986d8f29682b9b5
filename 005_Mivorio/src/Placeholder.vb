' Placeholder so the project builds before its first class lands; the 005 helper deletes this file.
Friend Module Placeholder
End Module
