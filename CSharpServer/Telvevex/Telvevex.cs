/*
 * Works a pin on the IT8785 chip named by the constants, using raw port reads and writes from
 * Inpout32.dll. clsPortControl only exposes the native Inp32 and Out32 calls. clsShuttleLade
 * reaches the chip through the index/data port pair 0x4E/0x4F: it writes a register number to the
 * index port, then reads or writes the data port. OpenLade and CheckStatus share a preamble that
 * writes a fixed four-byte sequence, checks two chip ID bytes, selects the GPIO logical device and
 * assembles its base address. OpenLade then pulses two register bits for a timed period, while
 * CheckStatus reads a single bit.
 */
using System.Runtime.InteropServices; 



namespace Telvevex
{
    /// <summary>
    /// C# wrapper class using the inpout32.dll port I/O library.
    /// </summary>
    public class clsPortControl
    {
       /// <summary>
       /// Reads one value from the given I/O port address; callers use only its low byte.
       /// </summary>
       [ DllImport("Inpout32.dll") ]      
       public static extern short Inp32(int address);

       /// <summary>
       /// EntryPoint maps the native Out32 export to the managed name Output.
       /// </summary>
       [ DllImport("Inpout32.dll", EntryPoint = "Out32") ]
       public static extern void Output(int adress, int value);
	




    }
}


namespace Telvevex
{
    public class clsShuttleLade
    {
        private const int ITE_IO_ADDRESS_INDEX  = 0x2E ;
        private const int ITE_IO_ADDRESS_DATA   = 0x2F;

        /// <summary>
        /// Index and data ports of the chip; every register access in this class goes through this
        /// pair.
        /// </summary>
        private const int X50V4_IT8785_ADDRESS_INDEX = 0x4E;
        private const int X50V4_IT8785_ADDRESS_DATA  = 0x4F;

        /// <summary>
        /// Registers read back right after the entry sequence; their expected contents are 0x87 and
        /// 0x85.
        /// </summary>
        private const int ITE_CHIP_ID_HIGH   = 0x20;
        private const int ITE_CHIP_ID_LOW    = 0x21;
        private const int ITE_LDN_REGISTER   = 0x07;

        private const int IT8785_LDN_GPIO = 0x07;

        public clsShuttleLade()
        {

        }

        // timer sollte zwischen 1 und 40 liegen, sonst wird 250 ms lang geöffnet
        /// <summary>
        /// Diese Funktion öffnet und verschließt die Lade
        /// </summary>
        /// <param name="timer">Abhängig vom timer öffnet die Shuttlelade für einen bestimmten Zeitraum
        /// Je Zeiteinheit wird 50ms plus die vom Betriebssystem benötigten Zeit lang geöffnet.
        /// Wertebereich von 0 und 40
        /// </param>
        /// <returns>Liefert true wenn die Shuttlelade angesprochen werden konnte, sonst false (wenn z.B. falsche Hardware)</returns>
        private bool OpenLade(int timer)
        {
                bool bErfolg = true;
                int iBase;
                int Value;
                int i = 0;

                // This fixed sequence is written to the index port before any register is read,
                // and CheckStatus repeats it unchanged.
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX,0x87);
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX,0x01);
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX,0x55);
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX,0xAA);

                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, ITE_CHIP_ID_HIGH);
                i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);

                // A mismatch only sets the result to false; every write that follows still runs,
                // so a wrong chip still sees the register writes and the sleep.
                if(i!= 0x87) 
                {
                    bErfolg = false; 
                }


                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, ITE_CHIP_ID_LOW);                
                i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);

                if (i != 0x85)
                {
                    bErfolg = false; 
                }


                // Writes IT8785_LDN_GPIO into the LDN register so that registers 0x62 and 0x63 are
                // read from that device.
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, ITE_LDN_REGISTER);
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_DATA,IT8785_LDN_GPIO);   // this is the value for GPIO 


                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x62);                            
                i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);
                // Register 0x62 gives the high byte and 0x63 the low byte, so 0x0A and 0x00 yield
                // base 0x0A00.
                iBase = i << 8; 
                
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x63);
                i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);
                iBase = iBase + i; 
                                
                // Read-modify-write keeps the other bits: bit 7 of base+2 and bit 2 of base+4 are
                // cleared, and nothing else changes.
                i = Telvevex.clsPortControl.Inp32(iBase+2);
                Telvevex.clsPortControl.Output(iBase+2, i & 0x7F); //Data Register
                i = Telvevex.clsPortControl.Inp32(iBase+4);
                Telvevex.clsPortControl.Output(iBase+4, i & 0xFB);//Output enable register

                // Each timer unit gives 50 ms, so timer 10 waits 500 ms; timer 0, a negative value
                // or 41 and up fall back to 250 ms.
                Value = 50 * timer;

                if((timer <= 0) | (timer >=41)) 
                {
                    Value = 250;
                } 
                
                // Blocks the calling thread for the whole pulse, so the method returns only after
                // the bits are restored.
                System.Threading.Thread.Sleep(Value);

                // Sets bit 7 of base+2 and bit 2 of base+4 again, ending the pulse begun above.
                i = Telvevex.clsPortControl.Inp32(iBase+2);  //data register
                Telvevex.clsPortControl.Output(iBase+2, i | 0x80 );  

                i = Telvevex.clsPortControl.Inp32(iBase+4);  
                Telvevex.clsPortControl.Output(iBase+4, i | 0x04);  //Output enable register  
                     

                // Ends each access by writing 0x02 to register 0x02 through the index/data pair.
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x02);
                Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_DATA,0x02);


                return bErfolg;
                
        }


        /// <summary>
        /// Kontrolliert, ob die Shuttle Lade geöffnet ist
        /// </summary>
        private bool CheckStatus(out byte Status)
        {
            bool bErfolg = true;
            int iBase;
            int i = 0;

            // Same preamble as OpenLade; if the chip IDs do not match, Status is still read from
            // whatever base address comes back.
            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x87);
            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x01);
            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x55);
            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0xAA);

            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, ITE_CHIP_ID_HIGH);
            i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);

            if (i != 0x87)
            {
                bErfolg = false;
            }


            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, ITE_CHIP_ID_LOW);
            i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);

            if (i != 0x85)
            {
                bErfolg = false;
            }


            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, ITE_LDN_REGISTER);
            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_DATA, IT8785_LDN_GPIO);   // this is the value for GPIO 


            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x62);
            i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);
            iBase = i << 8;

            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x63);
            i = Telvevex.clsPortControl.Inp32(X50V4_IT8785_ADDRESS_DATA);
            iBase = iBase + i;


            // Isolates bit 3 of base+1, so Status is always 0 or 1; for example, a read of 0x0C
            // gives 1.
            i = Telvevex.clsPortControl.Inp32(iBase + 1); 
            Status = (byte) ((i & 0x08) >> 3); 
            

            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_INDEX, 0x02);
            Telvevex.clsPortControl.Output(X50V4_IT8785_ADDRESS_DATA, 0x02);


            return bErfolg;
        }


    }



}
