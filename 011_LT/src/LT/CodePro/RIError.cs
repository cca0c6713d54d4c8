namespace LT.CodePro
{
    /// <summary>The last error of a receiver.</summary>
    public enum RIError : int
    {
        Success = 0,
        NoError = Success,
        InternalError,
        DeviceNotFound,
        DeviceOpenFailed,
        DeviceIOError,
        SystemException,
        RemoteInitFailed,
        RemoteConnectionFailed
    }
}
