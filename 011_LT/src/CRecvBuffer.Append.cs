using System;
using System.Runtime.InteropServices;

/// <summary>The receive buffer of a serial receiver: raw bytes in, framed packets out (GetPacket).</summary>
partial class CRecvBuffer
{
    /// <summary>A buffer of Size bytes.</summary>
    public unsafe CRecvBuffer(int Size)
    {
        this.bufferlength = Size;
        // One byte more for the zero kept after the last byte.
        this.recvbuffer = (byte*)Module1.operator_new((uint)(Size + 1));
        this.eobIndex = 0;
        this.recvbuffer[0] = 0;
        this.spaceremaining = Size;
    }

    /// <summary>Appends the bytes read; what does not fit is dropped.</summary>
    /// <returns>The number of bytes taken.</returns>
    public unsafe int Append(byte* Data, int Count)
    {
        if (Count > this.spaceremaining)
            Count = this.spaceremaining;
        Module1.memmove_s(this.recvbuffer + this.eobIndex, (uint)this.spaceremaining, Data, (uint)Count);
        this.eobIndex += Count;
        this.recvbuffer[this.eobIndex] = 0;
        this.spaceremaining = this.bufferlength - this.eobIndex;
        return Count;
    }
}
