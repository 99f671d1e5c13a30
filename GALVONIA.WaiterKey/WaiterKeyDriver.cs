/*
 * Polls a DS9097U 1-Wire adapter on a serial port and turns keys appearing on it and leaving it
 * into WaiterKeyEvent Insert and Remove notifications for .NET and COM event sinks. Start
 * validates the port, opens and configures the adapter, and arms a one-shot timer. Each OnTimer
 * pass searches the bus under a lock on the adapter, compares the reversed ROM id with the stored
 * current key, raises events and re-arms itself. Stop disposes the adapter under that same lock
 * and clears adapter and timer. Failures go through HandleException, which writes a Fatal record
 * to the exception log set up by InitLogging and raises OnError.
 */
namespace GALVONIA.WaiterKey
{
    using DalSemi.OneWire;
    using DalSemi.OneWire.Adapter;    
    using NLog;
    using NLog.Config;
    using NLog.Layouts;
    using NLog.Targets;
    using GALVONIA.WaiterKey.Properties;
    using System;
    using System.Collections.Generic;
    using System.IO.Ports;
    using System.Runtime.InteropServices;
    using System.Threading;

    /// <summary>
    /// GALVONIA Waiter key driver. COM class
    /// </summary>
    [Guid("85E6010B-FC60-4A4E-8B9D-89654ED8E5CA"), ClassInterface(ClassInterfaceType.None), ComDefaultInterface(typeof(IWaiterKeyDriver))]
    [ComSourceInterfaces(typeof(IWaiterKeyDriverEvents))]
    public class WaiterKeyDriver : IDisposable, IWaiterKeyDriver
    {
        #region [Private members]
        private static Logger logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Named "ExceptionLogger"; InitLogging makes sure a rule routes this name to the daily
        /// exception file.
        /// </summary>
        private static Logger loggerException = LogManager.GetLogger("ExceptionLogger");
        private PortAdapter _adapter;
        /// <summary>
        /// Starts at Uninitialized, the enum's zero value, until the first Start or Stop.
        /// </summary>
        private StateTypes m_state;
        private String m_comPort;
        /// <summary>
        /// Milliseconds; used as the starting value and whenever ReadInterval is set to 10 or less.
        /// </summary>
        public const int DEFAULT_READ_INTERVAL = 250;
        private Timer _timer;
        /// <summary>
        /// Last key seen, already byte-reversed by MakeColumbusKey; null while no key is on the
        /// reader. Only OnTimer writes it.
        /// </summary>
        private Byte[] _currentKey;
        private int _readInterval = DEFAULT_READ_INTERVAL;
       
        #endregion
        #region [Constructor & Destructor]
        /// <summary>
        /// Each instance runs InitLogging, and later instances find the target and rule already
        /// present. The version line is logged at Fatal, the highest level, so any rule enabled for
        /// this logger passes it.
        /// </summary>
        public WaiterKeyDriver()
        {
            this.InitLogging();
            logger.Fatal("GALVONIA.WaiterKey.dll version {0}", this.Version);
        }
        /// <summary>
        /// Stops the driver if the owner never called Dispose; all exceptions are swallowed so none
        /// escape on the finalizer thread.
        /// </summary>
        ~WaiterKeyDriver()
        {
            try
            {
                Dispose();
                logger.Debug("Object disposed by GC.");
            }
            catch (Exception)
            {
            }
        }
        #endregion
        #region [Event Error]
        public delegate void ErrorEventDelegate(Object sender, ErrorEventArgs e);
       
        public event ErrorEventDelegate OnError;
        /// <summary>
        /// Writes one Fatal record to the exception logger with the exception plus OS, runtime,
        /// port and key details, then raises OnError with the same exception. OnTimer, Start and
        /// Stop call it on failure.
        /// </summary>
        protected void HandleException(Object sender, Exception exception)
        {
            LogEventInfo info = new LogEventInfo();
            info.Exception = exception;            
            info.Level = LogLevel.Fatal;
            info.TimeStamp = DateTime.Now;
            info.Properties["WindowsVersion"] = Environment.OSVersion;
            info.Properties["FrameworkVersion"] = Environment.Version;
            info.Properties["GALVONIAWaiterKeyVersion"] = this.Version;
            info.Properties["CommandLine"] = Environment.CommandLine;
            info.Properties["ProcessorCount"] = Environment.ProcessorCount;

            // The driver passes itself, so SenderInfo is normally its ToString text, e.g.
            // "GALVONIA.WaiterKey COM3 Connected".
            if (sender != null)
                info.Properties["SenderInfo"] = sender.ToString (); 
            else
                info.Properties["SenderInfo"] = "<null>";
            
            info.Properties["ComPort"] = this.COMPort;

            // BitConverter.ToString gives hyphen-separated hex, e.g. bytes 0x0A, 0xFF become
            // "0A-FF".
            if (this.CurrentKey != null)
                info.Properties["CurrentWaiterKey"] = BitConverter.ToString(this.CurrentKey);
            else
                info.Properties["CurrentWaiterKey"] = "<null>";
           
            info.Properties["LoggingEnabled"] = false;
            info.Properties["LogPath"] = String.Empty;
            
            loggerException.Log(info);
            this.FireErrorEvent (new ErrorEventArgs (exception));
        }
        /// <summary>
        /// Handlers run synchronously on the calling thread, which for poll errors is the timer
        /// thread; an exception thrown by a handler propagates to the caller.
        /// </summary>
        protected void FireErrorEvent(ErrorEventArgs e)
        {
            if (this.OnError != null)
            {
                logger.Debug("Calling OnError event handler ...");
                this.OnError(this, e);
                logger.Debug("Completed OnError event handler.");
            }
            else logger.Warn("No OnError event handler attached.");
        }
        /// <summary>
        /// Logs the text at Error level on the class logger, not the exception logger, before
        /// raising OnError.
        /// </summary>
        protected void FireErrorEvent(string errorMessage)
        {
            logger.Error(errorMessage);
            this.FireErrorEvent(new ErrorEventArgs(errorMessage));        
        }
        #endregion
        #region [Event WaiterKeyAction]
        public delegate void WaiterKeyActionDelegate(Object sender, WaiterKeyActionEventArgs e);
        public event WaiterKeyActionDelegate WaiterKeyEvent;
        /// <summary>
        /// Raised from OnTimer while it holds the lock on the adapter, so a slow handler delays the
        /// next poll and makes Stop wait.
        /// </summary>
        protected void OnWaiterKeyEvent (Byte[] waiterKeyId , WaiterKeyActionType type)
        {
            if (this.WaiterKeyEvent != null)
            {
                logger.Debug("Calling WaiterKeyEvent handler for {0}-{1}", type, BitConverter.ToString (waiterKeyId));
                this.WaiterKeyEvent(this, new WaiterKeyActionEventArgs (waiterKeyId, type));
                logger.Debug("Completed WaiterKeyEvent handler.");
            }
            else logger.Warn("No event handler to WaiterKeyEvent attached");
        }
        #endregion
        #region [Event StateChange]
        public event EventHandler StateChanged;
        /// <summary>
        /// Gets or sets the state of this driver
        /// </summary>
        public StateTypes State
        {
            get
            {
                return this.m_state;
            }
            // Raises StateChanged only on a real change; setting the same state again raises
            // nothing. Start and Stop are the only writers.
            protected set
            {
                if (this.m_state != value)
                {
                    logger.Debug("Changing state from '{0}' to '{1}'.", this.m_state, value);
                    this.m_state = value;
                    this.OnStateChanged(EventArgs.Empty);
                }
            }
        }
        protected virtual void OnStateChanged(EventArgs e)
        {
            if (this.StateChanged != null)
            {
                logger.Debug("Calling StateChanged handler ..");
                this.StateChanged(this, e);
                logger.Debug("Completed StateChanged handler.");
            }
            else logger.Warn("No handler to StateChanged attached");
        }
        #endregion
        #region [Properties]
        /// <summary>
        /// True between a Start that got as far as creating the timer and the next Stop, which
        /// nulls both fields.
        /// </summary>
        public Boolean IsRunning
        {
            get
            {
                return  _adapter != null && _timer != null;                
            }
        }
        public String COMPort
        {
            get { return m_comPort; }
            // The name is validated before the active check, so an invalid name throws
            // ArgumentException even while running. Start writes the field directly and does not
            // use this setter.
            set 
            {
                this.CheckComPort(value);
                if (_adapter == null)
                    m_comPort = value;
                else
                    throw new InvalidOperationException ("Cannot change the COM port while the driver is active");
            }
        }
        /// <summary>
        /// Checks if the passed port name is valid. Otherwise, it will throw an ArgumentException or ArgumentOutOfRange exception
        /// </summary>
        /// <param name="comPort"></param>
        void CheckComPort(String comPort)
        {
            // Trim also rejects names made only of whitespace, such as "  ".
            if (String.IsNullOrEmpty(comPort) || comPort.Trim().Length == 0)
                throw new ArgumentException("Passed com port name is null or empty.", "comPort");

            // Unter Mono/Linux heissen die seriellen Ports /dev/tty..., nicht COMn.
            if (!comPort.ToUpper().StartsWith("COM") && !comPort.StartsWith("/dev/"))
                 throw new ArgumentOutOfRangeException("Passed com port name must start with the text 'COM'", "comPort");
                
            // The name must equal an installed port exactly, case included: "com3" passes the
            // prefix test through ToUpper but fails here if the system lists "COM3".
            String[] ports = SerialPort.GetPortNames();
            foreach (var port in ports)
            {
                if (port == comPort)
                    return;
            }
            throw new ArgumentOutOfRangeException(String.Format("COM port '{0}' not valid", comPort), "comPort");
        }
        public int ReadInterval
        {
            get { return _readInterval; }
            set 
            {
                // Values of 10 or less fall back to 250; e.g. 5 becomes 250 and 100 stays 100. A
                // new value takes effect at the next re-arm in OnTimer, not for the pass already
                // scheduled.
                if (value != _readInterval)
                {
                    if (value > 10)
                        _readInterval = value;
                    else
                        _readInterval = DEFAULT_READ_INTERVAL;
                }
            }
        }
        /// <summary>
        /// Runs on a thread-pool thread. The timer is one-shot, with period -1, and is re-armed at
        /// the end of each pass, so passes never overlap.
        /// </summary>
        private void OnTimer (Object state)
        {
          
            // When the adapter is gone or State is not Connected, the pass does nothing and does
            // not re-arm, so polling ends after Stop.
            PortAdapter adapter = _adapter;
            if (adapter != null && State == StateTypes.Connected)
            {
                // Stop takes this same lock before disposing the adapter, so it waits for a pass
                // in progress to finish.
                lock (adapter)
                {
                    try
                    {
                        _adapter.BeginExclusive(false);
                        
                        // Receives the 8-byte ROM id of each device found. MakeColumbusKey returns
                        // a new array, so the next search does not overwrite the stored key.
                        byte[] id = new byte[8];
                        if (_adapter.GetFirstDevice(id, 0))
                        {
                            do
                            {
                                Byte[] columbusKey = MakeColumbusKey(id);
                                // Insert is raised only for a key that differs from the stored
                                // one, so a key that stays on the reader is reported once.
                                if (!IsCurrentKey(columbusKey))
                                {
                                    _currentKey = columbusKey;
                                    this.OnWaiterKeyEvent (_currentKey, WaiterKeyActionType.Insert);
                                }
                            } while (_adapter.GetNextDevice(id, 0));
                        }
                        else
                        {
                            // alleen uitvoeren als de key verwijderd is
                            if (_currentKey != null)
                            {                        
                                // Remove is raised before the field is cleared, so a handler
                                // reading CurrentKey still sees the key being removed.
                                this.OnWaiterKeyEvent (_currentKey, WaiterKeyActionType.Remove);
                                _currentKey = null;
                            }
                        }

                    }
                    catch (Exception e)
                    {
                        // Errors are reported but not rethrown, so the finally block still runs
                        // and schedules the next pass.
                        this.HandleException(this,e);
                    }
                    finally
                    {
                        if (_adapter != null)
                            _adapter.EndExclusive();
                        // Re-armed here so that a failed pass still schedules the next read.
                        Timer timer = _timer;
                        if (timer != null)
                        {
                            try
                            {
                                // ObjectDisposedException here means Stop disposed the timer after
                                // it was read, so no further pass is needed and polling just ends.
                                timer.Change (_readInterval, -1);
                            }
                            catch (ObjectDisposedException)
                            {
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Gets the current waiter key in Aloha format that is inserted into the reader. If there is no key found, a null
        /// reference is returned.
        /// </summary>
        public Byte[] CurrentKey
        {
            get { return _currentKey; }            
        }
        public String Version
        {
            get
            {
                // Four-part assembly version string, major.minor.build.revision.
                return this.GetType().Assembly.GetName().Version.ToString();
            }
        }
        #endregion
        #region [Methods]
        /// <summary>
        /// Records and validates the port, stops any earlier session, goes to Connecting, opens and
        /// configures the adapter, schedules the first read, then goes to Connected. On any failure
        /// the error is logged and raised through OnError, the port is cleared and the exception is
        /// rethrown.
        /// </summary>
        public void Start(String comPort)
        {
            logger.Debug("Try starting on port '{0}'...", comPort);

            try
            {
                // Set before validation so HandleException records the attempted port if the check
                // fails.
                this.m_comPort = comPort;
                this.CheckComPort(comPort);
                // Releases any adapter and timer from an earlier Start; this raises Disconnecting
                // and then Disconnected before Connecting.
                Stop();
                this.State = StateTypes.Connecting;
                // Opens the adapter registered under the name DS9097U on the chosen port.
                _adapter = AccessProvider.GetAdapter("{DS9097U}", m_comPort);
                logger.Debug("Found DS9097u on port '{0}'...", m_comPort);

                // Searches every device of every family code at regular 1-Wire speed.
                _adapter.SetSearchAllDevices();
                _adapter.TargetAllFamilies();
                _adapter.Speed = OWSpeed.SPEED_REGULAR;

                // The first pass runs _readInterval ms from now with no period, since OnTimer
                // schedules each following pass.
                _timer = new Timer(OnTimer, null, _readInterval, -1);
                this.State = StateTypes.Connected;                
            }
            catch (Exception e)
            {
                this.HandleException(this, e);
                m_comPort = null;
                throw e;
            }
        }
        /// <summary>
        /// Also callable when not running: it still raises Disconnecting and then Disconnected,
        /// because the finally block resets the fields and the state whether or not disposal
        /// failed.
        /// </summary>
        public void Stop()
        {
            try
            {
                this.State = StateTypes.Disconnecting;
                if (_adapter != null)
                    lock (_adapter)
                    {
                        // Disposing under the adapter lock waits for a running OnTimer pass; the
                        // next pass finds a null adapter or a state other than Connected and does
                        // not re-arm.
                        _adapter.Dispose();
                    }
                if (_timer != null)
                    _timer.Dispose();
            }
            catch (Exception e)
            {
                this.HandleException(this, e);                
            }
            finally
            {
                this._adapter = null;
                this._timer = null;
                this.State = StateTypes.Disconnected;                
            }
        }
        
        /// <summary>
        /// Also reached from the finalizer; both paths just stop the driver.
        /// </summary>
        public void Dispose()
        {
            this.Stop ();
        }
        /// <summary>
        /// E.g. "GALVONIA.WaiterKey COM3 Connected", with "&lt;null&gt;" in place of a port that
        /// was never set or was cleared after a failed Start.
        /// </summary>
        public override string ToString()
        {
            return String.Format("GALVONIA.WaiterKey {0} {1}", 
                !String.IsNullOrEmpty(this.m_comPort) ? this.m_comPort : "<null>", 
                this.m_state.ToString ());
        }
        #region [Helper members]
        /// <summary>
        /// Compares byte by byte over _currentKey's length; both arrays come from MakeColumbusKey
        /// and hold 8 bytes. Returns false when either is null, so the first key after a removal
        /// always counts as new.
        /// </summary>
        private bool IsCurrentKey(Byte[] k1)
        {
            if ((_currentKey != null) && (k1 != null))
            {
                for (int i = 0; i < _currentKey.Length; i++)
                {
                    if (_currentKey[i] != k1[i])
                        return false;
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// Copies the id and reverses its byte order, e.g. 01 02 … 08 becomes 08 07 … 01;
        /// CurrentKey and all key events carry this order.
        /// </summary>
        private byte[] MakeColumbusKey(byte[] keyId)
        {
            List<byte> key = new List<byte>(keyId);
            key.Reverse();
            return key.ToArray();
        }
        /// <summary>
        /// Adds to the existing NLog configuration instead of replacing it. It creates the
        /// exceptionFile target only when absent, and a Trace-level rule for ExceptionLogger only
        /// when no rule matches that name, so repeated calls add nothing twice.
        /// </summary>
        private void InitLogging()
        {
            LoggingConfiguration config;
            if (LogManager.Configuration != null)
                config = LogManager.Configuration;
            else
                config = new LoggingConfiguration();

            Target targetException = config.FindTargetByName("exceptionFile");
            if (targetException == null)
            {
                targetException = new FileTarget();
                config.AddTarget("exceptionFile", targetException);
                targetException.Name = "exceptionFile";
                FileTarget file = targetException as FileTarget;
                // One file per day beside the application, e.g.
                // GALVONIA.WaiterKey.dll_exception_20240131.log for that date.
                file.FileName = "${BaseDir}\\GALVONIA.WaiterKey.dll_exception_${date:format=yyyyMMdd}.log";
                // The record layout comes from the assembly's string resource
                // NLog_ExceptionFormat.
                file.Layout = Resources.NLog_ExceptionFormat;
            }

            LoggingRule ruleEx = null;
            foreach (LoggingRule rule in config.LoggingRules)
            {
                if (rule.NameMatches(loggerException.Name))
                    ruleEx = rule;
            }
            if (ruleEx == null)
                config.LoggingRules.Add(ruleEx = new LoggingRule(loggerException.Name , LogLevel.Trace , targetException));

            // Assigning the configuration back makes NLog apply the added target and rule.
            LogManager.Configuration = config;
        }
        #endregion
        #endregion       
    }
}
