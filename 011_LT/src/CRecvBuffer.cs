/*
 * Holds received bytes in a native buffer and extracts framed packets from it. GetPacket finds the
 * first start byte and works out where that frame ends. It copies a complete frame out and shifts
 * the remaining bytes to the front, keeping eobIndex and spaceremaining up to date.
 */
using System;

partial class CRecvBuffer : IDisposable
{
    unsafe byte* recvbuffer;
    int bufferlength;
    /// <summary>
    /// Count of bytes held; after each removal the byte at this index is set to zero.
    /// </summary>
    int eobIndex;
    int spaceremaining;
    private unsafe void ReleaseBuffer()
    {
        Module1.delete(this.recvbuffer);
    }

    protected CRecvBuffer()
    {
    }

    /// <summary>
    /// On entry *length is the capacity of buffer; on success it becomes the frame size, otherwise
    /// zero.
    /// </summary>
    public unsafe bool GetPacket(byte* buffer, int* length)
    {
        int indexEOT;
        int bufferIndex;
        int foundSOH = -1;

        bufferIndex = 0;
        if (0 < this.eobIndex)
        {
            do
            {
                if (this.recvbuffer[bufferIndex] == 2)
                {
                    foundSOH = bufferIndex;
                    break;
                }
                ++bufferIndex;
            }
            while (bufferIndex < this.eobIndex);
        }
        // The start byte needs two bytes after it, because the third byte may hold the frame size.
        if (foundSOH < 0 || foundSOH + 2 >= this.eobIndex)
        {
            *length = 0;
            return false;
        }
        byte* recvBufferOffset = this.recvbuffer + foundSOH;
        if (recvBufferOffset[1] != 100)
        {
            // The third byte is the total frame size, so a start at 3 with size 5 ends at index 7.
            indexEOT = recvBufferOffset[2] + foundSOH - 1;
        }
        else
        {
            indexEOT = foundSOH + 9;
        }
        // The frame must be fully received and smaller than the capacity, leaving room for the
        // zero written after it.
        if (indexEOT < this.eobIndex && foundSOH >= 0 && indexEOT > foundSOH && indexEOT - foundSOH + 1 < *length)
        {
            Module1.memmove_s(buffer, (uint)(*length), recvBufferOffset, (uint)(indexEOT - foundSOH + 1));
            *length = indexEOT - foundSOH + 1;
            buffer[indexEOT - foundSOH + 1] = 0;
            if (this.eobIndex > indexEOT + 1 && (this.recvbuffer[indexEOT + 1] == 6 || this.recvbuffer[indexEOT + 1] == 21))
            {
                ++indexEOT;
            }
            // Any bytes before the start byte are discarded along with the frame.
            Module1.memmove_s(this.recvbuffer, (uint)this.bufferlength, this.recvbuffer + indexEOT + 1, (uint)(this.eobIndex - indexEOT));
            this.eobIndex -= indexEOT + 1;
            this.recvbuffer[this.eobIndex] = 0;
            this.spaceremaining = this.bufferlength - this.eobIndex;
            return true;
        }
        else
        {
            // A frame that can never be delivered is dropped so later frames are still reached.
            if (indexEOT <= foundSOH || indexEOT < this.eobIndex)
            {
                // A size byte below 2 gives no usable end, so only bytes up to the start byte are
                // dropped; an incomplete frame stays for a later call.
                if (indexEOT <= foundSOH)
                {
                    indexEOT = foundSOH;
                }
                Module1.memmove_s(this.recvbuffer, (uint)this.bufferlength, this.recvbuffer + indexEOT + 1, (uint)(this.eobIndex - indexEOT));
                this.eobIndex -= indexEOT + 1;
                this.recvbuffer[this.eobIndex] = 0;
                this.spaceremaining = this.bufferlength - this.eobIndex;
            }
            *length = 0;
            return false;
        }
    }

    public int Length()
    {
        return this.spaceremaining;
    }

    protected virtual unsafe void Dispose(bool disposing)
    {
        if (disposing)
        {
            Module1.delete(this.recvbuffer);
        }
    }

    public void Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
