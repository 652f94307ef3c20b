''' <summary>
''' Represents the different types of failure conditions, when accessing the file level.
''' </summary>
''' <remarks>
''' The public interface (Import and Open Evaluate or Create Methods) will not throw any exceptions. <br/>
''' The Script Model, will throw the FileIOException with the desired type, when the file level 
''' handling fails. 
''' </remarks>
Public Enum FileIOExceptionType

	' A part of the path is not available e.g. drive not available, folder not available 
	DirectoryNotFound
	' The file, that should be imported, do not exists on the storage media
	FileNotFound
	' The file is already opened in some other application
	FileLocked
	' The operating system or storage media denied access to a file.
	UnauthorizedAccess
	' The media is full, or damaged
	StorageMediaFullOrDamaged
	' The media is write protected, or the file is read only. 
	StorageMediaWriteProtected
	' The media is not ready to be accessed, no disk in drive, no network connection etc. 
	DriveNotReady
	' General I/O failure ( disk or network failure), that is not covered by any other IO exception. 
	FailedToAccessDisk
	' General System failure ( failure of a device or serial/network port etc.), that is not covered by any other IO exception. 
	FailedToAccessFile
	' The name the X100 main window gives a file locked by other software
	SharingViolation = FileLocked
End Enum
