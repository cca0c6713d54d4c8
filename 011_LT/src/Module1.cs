using System;
using System.Runtime.InteropServices;

/// <summary>The C runtime calls of the receiver classes: memory for the receive buffer and memmove_s.</summary>
internal static class Module1
{
    public static unsafe void* operator_new(uint Size)
    {
        return (void*)Marshal.AllocHGlobal((int)Size);
    }

    public static unsafe void delete(void* Memory)
    {
        Marshal.FreeHGlobal((IntPtr)Memory);
    }

    /// <summary>Copies Count bytes (the areas may overlap); fails when they do not fit in Destination.</summary>
    public static unsafe int memmove_s(void* Destination, uint DestinationSize, void* Source, uint Count)
    {
        if (Count > DestinationSize)
            return 34;
        Buffer.MemoryCopy(Source, Destination, DestinationSize, Count);
        return 0;
    }
}
