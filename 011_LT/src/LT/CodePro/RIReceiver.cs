/*
 * Drives a USB receiver through imported D2XX driver calls and coordinates with a background
 * receive thread through Win32 event handles. The Start methods reset the start-related events,
 * record the requested mode and, only while the device is Idle, signal startEvent and wait up to
 * five seconds on runningEvent. The End methods and Close signal stopEvent. Teardown signals stop
 * and then exit, closes every event handle and aborts the thread. Received data reaches
 * subscribers through synchronized events. Many device operations are virtual hooks whose base
 * versions return fixed defaults for derived classes to replace.
 */
using System;
using System.Threading;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace LT.CodePro;


internal partial class RIReceiver : IDisposable
{    
#region Constructor/Finaliser/Deleters

    /// <summary>
    /// Only the managed path, with disposing true, tears the receiver down; with false nothing is
    /// released here.
    /// </summary>
    protected virtual void Dispose (bool disposing) 
    {
      if ( disposing )
      {        
        // if there is any disposing to perform in addition to finalisation
        DeleteRIReceiverObject();
      }
    }
    /// <summary>
    /// Runs the full teardown and then tells the runtime that finalization is no longer needed for
    /// this object.
    /// </summary>
    public void Dispose() 
    {
      Dispose(true);  
      GC.SuppressFinalize( this );
    }
    /// <summary>
    /// Remote receivers skip all of this, since isRemote gates the whole body. Stop is signalled
    /// before exit, with a 10 ms pause after each, so a thread waiting on these events gets a
    /// chance to react to one before the next. The handles are closed only after both signals,
    /// because a closed handle can no longer be signalled.
    /// </summary>
    private void DeleteRIReceiverObject()
    {   
      if ( !isRemote )
      {
        unsafe { SetEvent( stopEvent ); }
        Thread.Sleep ( 10 );
        unsafe { SetEvent( exitEvent ); }
        Thread.Sleep ( 10 );
        unsafe { CloseHandle( recvEvent ); }
        unsafe { CloseHandle( startEvent ); }
        unsafe { CloseHandle( stopEvent ); }
        unsafe { CloseHandle( exitEvent ); }
        unsafe { CloseHandle( runningEvent ); }
        receiveThread.Abort();
      }
    }

#endregion

#region API Import Signatures

    /// <summary>
    /// Each D2XX import returns the driver's status code as a uint, where zero means success.
    /// </summary>
    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_Open(
        int deviceNumber,                
        void **pHandle );                

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_OpenEx(
        void *pArg1,
        uint Flags,
        void **pHandle); 
    
    /// <summary>
    /// Two FT_ListDevices overloads exist so the first argument can be passed either as a plain
    /// number or as a pointer, depending on which layout the Flags value asks the driver for.
    /// </summary>
    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_ListDevices(
        uint pvArg1,
        void *pvArg2,
        uint dwFlags);
    
    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_ListDevices(
      void *pArg1,
      void *pArg2,
      uint Flags);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_Close(
        void *ftHandle);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_SetBaudRate(
        void * ftHandle,
        uint BaudRate);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_SetDataCharacteristics(
        void * ftHandle,
        byte WordLength,
        byte StopBits,
        byte Parity);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_ResetDevice(
        void * ftHandle);

    /// <summary>
    /// Writes the receive queue byte count, the transmit queue byte count and the event status
    /// through the three pointers.
    /// </summary>
    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_GetStatus(
        void * ftHandle,
        uint *dwRxBytes,
        uint *dwTxBytes,
        uint *dwEventDWord);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_Read(
        void * ftHandle,
        void * lpBuffer,
        uint nBufferSize,
        uint *lpBytesReturned);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_Write(
        void * ftHandle,
        void * lpBuffer,
        uint nBufferSize,
        uint *lpBytesWritten);

    /// <summary>
    /// Param takes a Win32 event handle, which the driver signals whenever any event selected in
    /// Mask occurs.
    /// </summary>
    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_SetEventNotification(
        void * ftHandle,
        uint Mask,
        void * Param);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_Purge(
        void * ftHandle,
        uint Mask);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_EE_Read(
        void * ftHandle,
        void * pvArg2 );

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_EE_UAWrite(
        void * ftHandle,
        byte *pucData,
        uint dwDataLen);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_EE_UARead(
        void * ftHandle,
        byte *pucData,
        uint dwDataLen,
        uint *lpdwBytesRead);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_SetTimeouts(
        void * ftHandle,
        uint ReadTimeout,
        uint WriteTimeout);

    [DllImport("FTD2XX.dll")]
    protected static extern unsafe uint FT_SetBitMode(
        void * ftHandle, 
        byte mask,
        byte mode);


    /// <summary>
    /// Returns WAIT_OBJECT_0, which is zero, when the handle is signalled, or a timeout code after
    /// dwMilliseconds; passing uint.MaxValue equals the Win32 INFINITE wait.
    /// </summary>
    [DllImport("Kernel32.dll")]
    protected static extern unsafe uint WaitForSingleObject(
        void * hHandle,
        uint dwMilliseconds);

    /// <summary>
    /// When waiting for any handle, the return value minus WAIT_OBJECT_0 is the index of the handle
    /// that was signalled.
    /// </summary>
    [DllImport("Kernel32.dll")]
    protected static extern unsafe uint WaitForMultipleObjects(  // Wait for multiple objects
        uint nCount,                         // Count of objects
        void **lpHandles,                     // Array of objects
        int bWaitAll,                            // Continue when first object signalled or all objects signalled
        uint dwMilliseconds);                 // Timeout

    /// <summary>
    /// For a manual-reset event a signal stays set until ResetEvent is called. Stale signals of
    /// that kind are what the explicit resets in the start methods clear.
    /// </summary>
    [DllImport("Kernel32.dll")]
    protected static extern unsafe void * CreateEvent(
        void * pNULL,
        int bManualReset,
        int bInitialState,
        sbyte * pcNULL);

    [DllImport("Kernel32.dll")]
    protected static extern unsafe int SetEvent(
        void * hEvent);

    /// <summary>
    /// Declared as returning void, so a failed close is not reported to the caller.
    /// </summary>
    [DllImport("Kernel32.dll")]
    protected static extern unsafe void CloseHandle(    
       void * hHandle);                        

    [DllImport("Kernel32.dll")]
    protected static extern unsafe int ResetEvent(
        void * hHandle);                        

#endregion

#region Members

    /// <summary>
    /// Close treats (void*)-1 as meaning no device is open and stores it after closing, so a second
    /// Close returns at once.
    /// </summary>
    protected unsafe void * ftHandle;
    
    /// <summary>
    /// Shown uses are as follows: startEvent wakes the receive thread, runningEvent is awaited to
    /// confirm it started, and stopEvent ends a session. exitEvent is signalled only in teardown,
    /// and recvEvent is reset at every start and closed in teardown.
    /// </summary>
    protected unsafe void * recvEvent;
    protected unsafe void * startEvent;
    protected unsafe void * stopEvent;
    protected unsafe void * exitEvent;
    protected unsafe void * runningEvent;

    protected bool isLegacyDevice;
    /// <summary>
    /// Changed only through SetReceiveMode; the base version always stores 0.
    /// </summary>
    protected int receiveMode;

    private ResponseEventHandler responseHandler;
    private UserDataEventHandler userDataHandler;
    private PresentationEventHandler presentationHandler;
    private QuestionEventHandler questionHandler;
    private MultiDigitEventHandler multiDigitHandler;
    private AlphaDataEventHandler alphaDataHandler;
    private SingleDigitTestDataEventHandler singleDigitTestDataHandler;
    private MultiDigitTestDataEventHandler multiDigitTestDataHandler;

    /// <summary>
    /// Serial line settings kept for use elsewhere; dataBits, stopBits and parity have setters
    /// only.
    /// </summary>
    private uint baudRate;
    private byte dataBits;
    private byte stopBits;
    private byte parity;
    private int deviceNumber;
    /// <summary>
    /// When true, disposal leaves the event handles and the thread untouched.
    /// </summary>
    private bool isRemote;

    /// <summary>
    /// Chosen by the Start methods and checked by Close. Because Polling is 0, a fresh instance
    /// already reads as Polling before any start.
    /// </summary>
    private Mode deviceMode;
    /// <summary>
    /// Gates the start calls, which need Idle, the end calls, which need Running, and the Channel
    /// and Version reads.
    /// </summary>
    private State deviceState;
    private PollingMode pollingMode;
    /// <summary>
    /// WakeUpReceiveThread sets this to InternalError on a timeout and reports success only while
    /// it still reads Success.
    /// </summary>
    private RIError lastDeviceError;
    uint readTimeout;
    uint writeTimeout;

    /// <summary>
    /// Stored by StartCorrectPoll before the Idle check, so the array is kept even when the start
    /// is refused.
    /// </summary>
    char [] correctAnswers;

    private bool acceptKeypadUserData;

    private int productId;
    private string receiverType;
    private string manufacturer;
    private string manufacturerId;
    private string description;
    private string serialNumberUSB;
    private string serialNumber;
    private string version;

    /// <summary>
    /// Aborted during teardown of a non-remote receiver.
    /// </summary>
    private Thread receiveThread;

#endregion

#region Events
      // These are the events..
      protected void raise_OnReceiverResponse(object value0, ResponseEventArgs value1) { ResponseEventHandler handler = responseHandler; if (handler != null) handler(value0, value1); }
      /// <summary>
      /// The add and remove accessors lock on the instance, so two threads subscribing at once
      /// cannot lose a delegate while combining. Each raise_ helper reads the field into a local
      /// before testing it for null.
      /// </summary>
      public event ResponseEventHandler OnReceiverResponse {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.responseHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.responseHandler -= value; }
      }

      /// <summary>
      /// Passes this as the sender, while raise_OnReceiverResponse forwards a caller-supplied
      /// sender; both read the same delegate field.
      /// </summary>
      protected virtual void ReceiverResponse ( ResponseEventArgs e )
      {         
        // Copy to a temporary variable to be thread-safe.
        ResponseEventHandler OnReceiverResponse = this.responseHandler;
        if (OnReceiverResponse != null)
        {
          OnReceiverResponse(this, e);
        }
      }

      protected void raise_OnUserData(object value0, UserDataEventArgs value1) { UserDataEventHandler handler = userDataHandler; if (handler != null) handler(value0, value1); }
      public event UserDataEventHandler OnUserData {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.userDataHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.userDataHandler -= value; }
      }                  

      protected virtual void UserData ( UserDataEventArgs e )
      {       
        // Copy to a temporary variable to be thread-safe.
        UserDataEventHandler OnUserData = this.userDataHandler;
        if (OnUserData != null)
        {
          OnUserData(this, e);
        }
      }
    
      protected void raise_OnPresentation(object value0, PresentationEventArgs value1) { PresentationEventHandler handler = presentationHandler; if (handler != null) handler(value0, value1); }
      public event PresentationEventHandler OnPresentation {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.presentationHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.presentationHandler -= value; }
      }

      protected virtual void PresentationData ( PresentationEventArgs e )
      {
        // Copy to a temporary variable to be thread-safe.
        PresentationEventHandler OnPresentation = this.presentationHandler;
        if (OnPresentation != null)
        {
          OnPresentation(this, e);
        }
      }

      protected void raise_OnQuestion(object value0, QuestionsEventArgs value1) { QuestionEventHandler handler = questionHandler; if (handler != null) handler(value0, value1); }
      public event QuestionEventHandler OnQuestion {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.questionHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.questionHandler -= value; }
      }

      protected virtual void QuestionData ( QuestionsEventArgs e )
      {
        // Copy to a temporary variable to be thread-safe.
        QuestionEventHandler OnQuestion = this.questionHandler;
        if (OnQuestion != null)
        {
          OnQuestion(this, e);
        }
      }

      protected void raise_OnMultiDigitData(object value0, MultiDigitEventArgs value1) { MultiDigitEventHandler handler = multiDigitHandler; if (handler != null) handler(value0, value1); }
      public event MultiDigitEventHandler OnMultiDigitData {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.multiDigitHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.multiDigitHandler -= value; }
      }

      protected virtual void MultiDigitData ( MultiDigitEventArgs e )
      {
        // Copy to a temporary variable to be thread-safe.
        MultiDigitEventHandler OnMultiDigitData = this.multiDigitHandler;
        if (OnMultiDigitData != null)
        {
          OnMultiDigitData(this, e);
        }
      }


      protected void raise_OnAlphaData(object value0, AlphaDataEventArgs value1) { AlphaDataEventHandler handler = alphaDataHandler; if (handler != null) handler(value0, value1); }
      public event AlphaDataEventHandler OnAlphaData {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.alphaDataHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.alphaDataHandler -= value; }
      }

      protected virtual void AlphaDataData ( AlphaDataEventArgs e )
      {
        // Copy to a temporary variable to be thread-safe.
        AlphaDataEventHandler OnAlphaData = this.alphaDataHandler;
        if (OnAlphaData != null)
        {
          OnAlphaData(this, e);
        }
      }

      protected void raise_OnSingleDigitTestData(object value0, SingleDigitTestDataEventArgs value1) { SingleDigitTestDataEventHandler handler = singleDigitTestDataHandler; if (handler != null) handler(value0, value1); }
      public event SingleDigitTestDataEventHandler OnSingleDigitTestData {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.singleDigitTestDataHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.singleDigitTestDataHandler -= value; }
      }

      protected virtual void SingleDigitTestData ( SingleDigitTestDataEventArgs e )
      {
        // Copy to a temporary variable to be thread-safe.
        SingleDigitTestDataEventHandler OnSingleDigitTestData = this.singleDigitTestDataHandler;
        if (OnSingleDigitTestData != null)
        {
          OnSingleDigitTestData(this, e);
        }
      }

      protected void raise_OnMultiDigitTestData(object value0, MultiDigitTestDataEventArgs value1) { MultiDigitTestDataEventHandler handler = multiDigitTestDataHandler; if (handler != null) handler(value0, value1); }
      public event MultiDigitTestDataEventHandler OnMultiDigitTestData {
        [MethodImplAttribute(MethodImplOptions.Synchronized)] add { this.multiDigitTestDataHandler += value; }
        [MethodImplAttribute(MethodImplOptions.Synchronized)] remove { this.multiDigitTestDataHandler -= value; }
      }

      protected virtual void MultiDigitTestData ( MultiDigitTestDataEventArgs e )
      {
        // Copy to a temporary variable to be thread-safe.
        MultiDigitTestDataEventHandler OnMultiDigitTestData = this.multiDigitTestDataHandler;
        if (OnMultiDigitTestData != null)
        {
          OnMultiDigitTestData(this, e);
        }
      }

#endregion
      
#region API accesses

  /// <summary>
  /// Uninitialized is 3 rather than 0, so default(Mode) is Polling and not Uninitialized.
  /// </summary>
  public enum Mode : int {
    Polling = 0,
    Matching = 1,
    CorrectPoll = 2,
    Uninitialized = 3
  }

  /// <summary>
  /// The default value is Uninitialized, and none of the Start methods proceed from it.
  /// </summary>
  public enum State : int {
    Uninitialized = 0,
    Idle,
    Running,
    Error
  }

  /// <summary>
  /// StartPolling casts its int argument here without a range check, so for example 7 is stored as
  /// (PollingMode)7.
  /// </summary>
  public enum PollingMode : int
  {
    Normal = 0,
    NoAck,
    XLMode,
    Test
  }

  public static int RI_IRRECEIVER = 0xDB10;
  public static int RI_RFIRBRIDGE = 0xDB11;
  public static int RI_RFRECEIVER = 0xDB12;
  public static int RI_RFRECEIVER_LR = 0xDB13;
  public static int RI_RCXR01 = 0xDB14;
  public static int RI_REMOTE = 0xE0E0;
      
  /// <summary>
  /// All four start-related events are reset even when the start is then refused; runningEvent is
  /// not reset. A stopEvent left set by an earlier EndPolling would otherwise still be signalled.
  /// When not Idle it returns false without changing the mode or polling mode.
  /// </summary>
  [return:MarshalAs(UnmanagedType.U1)]
  public virtual unsafe bool StartPolling( int pollingMode )
  {
    bool started = false;
    ResetEvent( recvEvent );
    ResetEvent( startEvent );
    ResetEvent( stopEvent );
    ResetEvent( exitEvent );

    if ( deviceState == State.Idle )  
    { 
      this.pollingMode = (PollingMode) pollingMode;

      deviceMode = Mode.Polling;
      started = WakeUpReceiveThread();
    }
    
    return started;     
  }
      
  /// <summary>
  /// Signals stop only while Running and does not wait for the thread to confirm. The device may
  /// therefore not be Idle yet when this returns, and an immediate restart can be refused.
  /// </summary>
  public virtual unsafe void EndPolling()
  {
    if ( deviceState == State.Running )
    {
      SetEvent( stopEvent );
        Thread.Sleep( 10 );
    }
  }
      
  /// <summary>
  /// Follows the same reset, check and wake pattern as StartPolling but leaves pollingMode
  /// unchanged.
  /// </summary>
  [return:MarshalAs(UnmanagedType.U1)]
  public virtual unsafe bool StartMatching()
  {
    bool started = false;
    ResetEvent( recvEvent );
    ResetEvent( startEvent );
    ResetEvent( stopEvent );
    ResetEvent( exitEvent );
        
    if ( deviceState == State.Idle )  
    {
      deviceMode = Mode.Matching;
      started = WakeUpReceiveThread();
    }
    return started;
  }
      
  public virtual unsafe void EndMatching()
  {
    if ( deviceState == State.Running )
    {
      SetEvent( stopEvent );
      Thread.Sleep( 10 );      
    }
  }
      
  /// <summary>
  /// The answers are stored before the Idle check, so a refused start still replaces
  /// correctAnswers.
  /// </summary>
  [return:MarshalAs(UnmanagedType.U1)]
  public virtual unsafe bool StartCorrectPoll( char [] answers )
  {
    bool started = false;
    ResetEvent( recvEvent );
    ResetEvent( startEvent );
    ResetEvent( stopEvent );
    ResetEvent( exitEvent );
    correctAnswers = answers;
    
    if ( deviceState == State.Idle )  
    {
      deviceMode = Mode.CorrectPoll;
      started = WakeUpReceiveThread();
    }
    return started;     
  }
      
  public virtual unsafe void EndCorrectPoll()
  {
    if ( deviceState == State.Running )
    {
      SetEvent( stopEvent );
      Thread.Sleep( 10 );      
    }
  }

  /// <summary>
  /// The base version reports success without calling AcknowledgeUserDataCommand or sending
  /// anything.
  /// </summary>
  [return:MarshalAs(UnmanagedType.U1)]
  public virtual bool AcknowledgeUserData ( String deviceId , sbyte ackType )
    {
      return true;
    }

  #endregion

#region Access Methods

  // ---------------
  // R_O
  // ---------------
  public String Type
  {
    get                { return receiverType;    }  
    protected set      { receiverType = value;   }
  }

  // ------
  // R_O
  // ------
  public String USBSerialNumber
  {
    get                { return serialNumberUSB;    }  
    protected set      { serialNumberUSB = value;   }
  }

  // ------
  // R_O
  // ------
  public String SerialNumber
  {
    get                { return serialNumber; }  
    protected set      { serialNumber = value; }
  }

  // -------------
  // R_O
  // -------------
  public String Manufacturer
  {
    get                { return manufacturer;    }  
    protected set      { manufacturer  = value;  }
  }

  // -------------
  // R_O
  // -------------
  public String ManufacturerId
  {
    get                { return manufacturerId;    }  
    protected set      { manufacturerId = value;   }
  }

  // -------------
  // R_O
  // -------------
  public String Description
  {
    get                { return description;   }  
    protected set      { description = value;    }
  }

  // ------------
  // R_O
  // ------------
  public int ProductId
  {
    get                { return productId;   }  
    protected set      { productId = value;    }
  }  

  // ---------
  // R_O
  // ---------
  public RIError LastError
  {
    get              { return lastDeviceError;  }
    protected set    { lastDeviceError = value; }
  }

  // ------------------   
  // R/W
  // ------------------
  public String Channel
  {                
      // Returns "n/a" unless Idle. The base GetDeviceChannel also returns "n/a", so a real channel
      // appears only when a derived class overrides it.
      get 
      { 
        //need to return "n/a" here if the device is busy 
        if ( deviceState == State.Idle ) return GetDeviceChannel(); else return "n/a";
      }
      // Ignored unless Idle; the bool from SetDeviceChannel is discarded, so a failed write is not
      // reported.
      set
      {
        if ( deviceState == State.Idle )
        {
          SetDeviceChannel( value );
        }
      }
  }

  // ------------------   
  // R/W
  // ------------------
  public String UserArea
  {
    // Unlike Channel and Version, this makes no Idle check before reading or writing.
    get { return ReadUserArea(); }
    set { WriteUserArea( value ); }
  }

  // ------------------   
  // R_O
  // ------------------
  public String Version 
  { 
      // Returns "n/a" while busy; with the base GetDeviceVersion it is "n/a" in every state.
      get 
      {
        //need to return "n/a" here if the device is busy
        if ( deviceState == State.Idle ) { return GetDeviceVersion(); } else return "n/a";
      }
  }

  // ------------------   
  // R/W
  // ------------------
  public String KeypadEEUserArea
  {
      // The base read returns "n/a" and the base write returns false; the setter discards that
      // result.
      get 
      {
          return ReadKeypadEEPromUserArea();
      }
      set 
      {
          this.WriteKeypadEEPromUserArea( value );
      }
  }

  // ------------------   
  // R/W
  // ------------------
  public bool AcceptKeypadUserData
  {
    [return:MarshalAs(UnmanagedType.U1)]
    get
      {
          return acceptKeypadUserData;
      }
    [param:MarshalAs(UnmanagedType.U1)]
    set
      {            
          acceptKeypadUserData = value;
      }
  }     

  // ------------------   
  // R_O
  // ------------------
  public bool LegacyDevice
  {
      [return:MarshalAs(UnmanagedType.U1)]
      get 
      {
        return isLegacyDevice;
      }
  }

  // ------------------   
  // R/W
  // ------------------
  public int ReceiveMode
  {
      get 
      {
          return this.receiveMode;
      }
      // Goes through SetReceiveMode, so with the base version setting 2 and then reading gives 0.
      set 
      {            
          SetReceiveMode( value );
      }
  }
#endregion

  /// <summary>
  /// Holds the value last stored by StartPolling.
  /// </summary>
  protected PollingMode PollMode {
    get { return this.pollingMode; }
  }


  protected uint BaudRate {
    get {
      return this.baudRate;
    }
    set {
      this.baudRate = value;
    }
  }


  protected byte DataBits {
    set {
      this.dataBits = value;
    }
  }

  protected byte StopBits {
    set {
      this.stopBits = value;
    }
  }

  protected byte Parity {
    set {
      this.parity = value;
    }
  }
      
#region External access

  /// <summary>
  /// Only Polling and Matching get a stop signal here; CorrectPoll does not. Since the default mode
  /// is Polling, a never-started receiver still signals stopEvent before FT_Close.
  /// </summary>
  protected unsafe void Close()
  {          
    if (this.ftHandle == (void *) -1)
      return;

    if (this.deviceMode == Mode.Polling || this.deviceMode == Mode.Matching)
    {
      unsafe { SetEvent( stopEvent ); }
      Thread.Sleep( 10 );      
    }    
    FT_Close(this.ftHandle);

    this.ftHandle = (void *)-1;
  }

  /// <summary>
  /// Blocks with no timeout until stopEvent is signalled.
  /// </summary>
  protected unsafe void WaitNoData()
  {
    WaitForSingleObject(stopEvent, uint.MaxValue);
  }

#endregion

    /// <summary>
    /// The same four resets the Start methods perform inline; runningEvent is left as it is.
    /// </summary>
    private void ResetEvents()
    {
      unsafe { ResetEvent( recvEvent ); }
      unsafe { ResetEvent( startEvent ); }
      unsafe { ResetEvent( stopEvent ); }
      unsafe { ResetEvent( exitEvent ); }
    }

    /// <summary>
    /// Overridable hook; the base version reads nothing and returns a fixed constant.
    /// </summary>
    protected virtual int ReceiveData ()
    {
      return 17;
    }

    /// <summary>
    /// Device command hooks: the base versions send nothing and report success, so with the base
    /// class every command appears to succeed.
    /// </summary>
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool StartPollCommand ( PollingMode mode )
    {
      return true;
    }
    
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool EndPollCommand ()
    {
      return true;
    }
    
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool StartUserDataCommand ()
    {
      return true;
    }
    
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool EndUserDataCommand ()
    {
      return true;
    }
    
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool AcknowledgeUserDataCommand ( String deviceId , sbyte ackType )
    {
      return true;
    }
    
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool StartMatchCommand ()
    {
      return true;
    }
    
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool EndMatchCommand ()
    {
      return true;
    }

    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool StartCorrectPollCommand ( char [] answers )
    {
      return true;
    }

    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool EndCorrectPollCommand ()
    {
      return true;
    }

    protected virtual void SetReceiveMode(int value)
    {
      //set implmentation in derived class - default is to clear receive mode
      receiveMode = 0;
    }
    
    /// <summary>
    /// The base version changes nothing and reports success.
    /// </summary>
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool SetDeviceChannel( string value ) 
    {
        return true;
    } 

    protected virtual String GetDeviceChannel() 
    { 
      return "n/a";
    }
    
    protected virtual String GetDeviceVersion() 
    { 
      return "n/a";
    }

    /// <summary>
    /// The base version reports failure without writing.
    /// </summary>
    [return:MarshalAs(UnmanagedType.U1)]
    protected virtual bool WriteKeypadEEPromUserArea( String value )
    {
        return false;
    }

    protected virtual string ReadKeypadEEPromUserArea()
    {
        return "n/a";
    }
    
    #region Sync stuff

    /// <summary>
    /// Signals startEvent, then waits up to 5000 ms on runningEvent. If it is signalled in time and
    /// lastDeviceError is Success, the result is true. If it is signalled with an error already
    /// recorded, the result is false and that error is kept. A timeout or failed wait sets
    /// InternalError and returns false.
    /// </summary>
    [return:MarshalAs(UnmanagedType.U1)]
    unsafe private bool WakeUpReceiveThread()
    {
      bool started = false;
      unsafe { SetEvent( startEvent ); }
            
      unsafe { if (WaitForSingleObject( runningEvent , 5000 ) == WAIT_OBJECT_0 )
               {
                  if (lastDeviceError == RIError.Success)
                  {
                    started = true;
                  }
               }
               else
               {
                  lastDeviceError = RIError.InternalError;              
               }  
        }             

      
      return started;
    }
    #endregion

    /// <summary>
    /// Caches the result in serialNumber. Because the check is strictly greater than six, "1234567"
    /// yields "123456", while a six-character value such as "123456" yields "NOTSET".
    /// </summary>
    private String ReadSerialNumber()
    {
        string readResult = ReadUserArea();
        if ( readResult.Length > 6 )
            serialNumber =  readResult.Substring( 0 , 6 );
        else
            serialNumber = "NOTSET";
        return serialNumber;
    }
}
