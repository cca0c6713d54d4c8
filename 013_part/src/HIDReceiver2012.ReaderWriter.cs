using System;
using System.Text;
using System.Threading;

/// <summary>HID receiver v2012.x: the reader and writer threads and the report dispatch.</summary>
public partial class HIDReceiver2012
{
    /// <summary>Reads the reports of the receiver and hands each to its parser.</summary>
    private unsafe void MessageReader()
    {
        byte[] Report = new byte[65];
        CommandResponse = new byte[65];
        _Connected = true;
        IsConnected = true;
        fixed (byte* Buffer = Report)
        {
            while (Module1.ReadReport(LocalHIDReadHandle, Buffer))
            {
                try
                {
                    ProcessReport(Buffer);
                }
                catch (Exception)
                {
                    // A report the parser cannot read (bad length or sequence field) is dropped.
                }
            }
        }
        _Connected = false;
        IsConnected = false;
    }

    /// <summary>Writes the queued messages to the receiver, one report each.</summary>
    private void MessageWriter()
    {
        while (!Closed)
        {
            byte[] Data = null;
            lock (oMessages)
            {
                if (oMessages.Count > 0)
                    Data = oMessages.Dequeue();
            }
            if (Data == null)
            {
                Thread.Sleep(5);
                continue;
            }
            MessageProcessed = SendReport(Data);
        }
    }

    /// <summary>Hands a report to the parser of its type (byte 1); other types are dropped.</summary>
    private unsafe void ProcessReport(byte* Buffer)
    {
        switch (Buffer[1])
        {
            // Answers to commands
            case ACK:
            case NAK:
                CommandAnswered(Buffer[1] == ACK);
                break;
            case CMD_SERIALNUMBER:
                serialNumber = new string((sbyte*)Buffer, 3, 6, Encoding.ASCII);
                KeepCommandResponse(Buffer);
                break;
            case CMD_VERSION:
                BuildVersionMessage(Buffer);
                KeepCommandResponse(Buffer);
                break;
            case CMD_CHANNEL:
                BuildChannelMessage(Buffer);
                KeepCommandResponse(Buffer);
                break;
            case CMD_USERAREA:
                BuildUserAreaMessage(Buffer);
                KeepCommandResponse(Buffer);
                break;
            // Keypad data, by the polling mode that asked for it
            case 0x6B:
                BuildStdPollingMessage(Buffer);
                break;
            case 0x61:
                if (AdvReceiveMode > 0)
                    BuildAlphaDataNXTMsg(Buffer);
                else
                    BuildAlphaDataMsg(Buffer);
                break;
            case 0x6D:
                if (_InMultiAnswerMode)
                    BuildMultiDigitMsg(Buffer);
                else if (AdvReceiveMode > 0)
                    BuildAlphaDataNXTMsg(Buffer);
                else
                    BuildLargePacketMsg(0x6D, Buffer, 0, 0);
                break;
            case 0x80:
            case 0x86:
                BuildLargePacketMsg(Buffer[1], Buffer, 0, 0);
                break;
            case 0x65:
                BuildUserDataMsg2(Buffer, Buffer[2], 0);
                break;
            case 0x71:
                BuildQuestionDataMsg(Buffer);
                break;
            case 0x70:
                BuildPresenterMsg(Buffer);
                break;
            case 0x74:
                BuildSingleDataMsg(Buffer, Buffer[2], 0);
                break;
            case 0x83:
            case 0x84:
                BuildEnhStdPollingMessage(Buffer[1], Buffer);
                break;
            case 0x72:
                BuildLegacyPollingMessage(Buffer + 3, Buffer[2]);
                break;
            // NXT test messages
            case 0xF1:
                BuildNXTTestMessage(Buffer);
                break;
            case 0x87:
                BuildNXTTestBlock(Buffer);
                break;
            case 0x76:
                BuildNXTTestSend(Buffer);
                break;
            case 0xF6:
                BuildNXTTestResponse(Buffer);
                break;
        }
    }

    /// <summary>Keeps the answer to the last command for ReadResponse.</summary>
    private unsafe void KeepCommandResponse(byte* Buffer)
    {
        for (int i = 0; i < 65; i++)
            CommandResponse[i] = Buffer[i];
        FirmwareResponse = false;
        CommandAnswered(true);
    }
}
