namespace KABDSQL.Properties {
    using System;
    
    
    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    ///   Die Bilder liegen in Resources.resx als Byte-Folgen (PNG) und werden hier zu Bitmaps.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("KABDSQL.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        ///   Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        private static System.Drawing.Bitmap Bild(string name) {
            object obj = ResourceManager.GetObject(name, resourceCulture);
            return new System.Drawing.Bitmap(new System.IO.MemoryStream((byte[])(obj)));
        }
        
        internal static System.Drawing.Bitmap Excel {
            get {
                return Bild("Excel");
            }
        }
        
        internal static System.Drawing.Bitmap ico_copy {
            get {
                return Bild("ico_copy");
            }
        }
        
        internal static System.Drawing.Bitmap PDF {
            get {
                return Bild("PDF");
            }
        }
        
        internal static System.Drawing.Bitmap save {
            get {
                return Bild("save");
            }
        }
        
        internal static System.Drawing.Bitmap Stimulsoft {
            get {
                return Bild("Stimulsoft");
            }
        }
    }
}
