/// <summary>
/// Rebuilds a long payload that arrives in numbered chunks, appending each in sequence and checking
/// a final one-byte checksum. Add returns 1 while more chunks are expected. It returns 0 when chunk
/// 255 brings a matching checksum, when a chunk arrives out of sequence, or when the text grows
/// past length. It returns 2 when the checksum differs.
/// </summary>
internal class LargePacketData : System.IDisposable
{
	private string data;
	
	private string serialNumber;
	
	private string controlNumber;
	
	private byte msgNumber;
	
	private int length;

	public LargePacketData(string serialNumber, string controlNumber, int length)
	{
		this.serialNumber = serialNumber;
		this.controlNumber = controlNumber;
		this.length = length;
		// Numbering starts at 1, and Add appends only the chunk whose number equals this counter.
		msgNumber = 1;
		data = "";
	}

	public string Data
	{
		get
		{
			return data;
		}
	}

	public string SerialNumber
	{
		get
		{
			return serialNumber;
		}
	}

	public string ControlNumber
	{
		get
		{
			return controlNumber;
		}
	}

	public int Add(byte msg, string data)
	{
		int result = 1;
		if (msg == 255)
		{
			// Chunk 255 carries the expected checksum as the low byte of its first character.
			byte b = (byte)data[0];
			if (CalculateChecksum() != b)
			{
				result = 2;
			}
			else
			{
				result = 0;
			}
		}
		else if (msg != msgNumber)
		{
			result = 0;
		}
		else
		{
			this.data += data;
			msgNumber = (byte)(msgNumber + 1u);
			if (this.data.Length > length)
			{
				result = 0;
			}
		}
		return result;
	}

	private byte CalculateChecksum()
	{
		int num = 0;
		byte b = 0;
		num = 0;
		if (0 < data.Length)
		{
			do
			{
				// The sum of character codes wraps to a byte, so "AB" gives 65+66=131.
				b = (byte)((uint)data[num] + (uint)b);
				num++;
			}
			while (num < data.Length);
		}
		return b;
	}

	protected virtual void Dispose([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing)
	{
	}

	public void Dispose()
	{
		Dispose(true);
		System.GC.SuppressFinalize(this);
	}
}
