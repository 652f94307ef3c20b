' Declares fifteen named values for instantiation failures, numbered implicitly from zero.
Namespace Exceptions

#Region " enums "
    Public Enum InstantiationExceptionType
        ''' <summary>
        ''' InvalidClassOrAssembly is 0 and MethodThrowsException is 14; values follow declaration
        ''' order, so new members go at the end to keep existing values.
        ''' </summary>
        InvalidClassOrAssembly
        InvalidClassArgument
        AssemblyNotFound
        ApplicationNotFound
        ClassNotFound
        PublicConstructorNotFound
        MethodAccessException
        ClassDoesNotImplementInterface
        InvalidApplicationArgument
        CannotInstantiateType
        FailedToFindOrOpenAssembly
        MethodAccessDenied
        MethodNotDefinedForInterface
        MethodNotFound
        MethodThrowsException
    End Enum
#End Region

End Namespace
