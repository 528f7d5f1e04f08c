/*
 * Holds the settings of one print object inside a layout block: its kind, position and size, font
 * and colours, line, barcode and chart settings, and the tables and fields it takes data from.
 * Every property is a plain get and set over a private field, with no validation and no
 * cross-checks, so values such as a negative width or a MinBreite above MaxBreite are kept as
 * given. Only FontStyle converts its value, storing the flags enum as an int, and Umbruch reads
 * and writes mStretch. The constructor gives every field a default, so a new object starts as type
 * Text with black colours, FontSize 10 and Umbruch on.
 */
using System;
using System.Drawing;

namespace clsListengeneratorLayout
{
    /// Properties der Druckobjekte (Text, Variable, Bild, Linie, Barcode, Chart)
    [Serializable]
    public class ClsLayoutPrintObjekt
    {
        /// <summary>
        /// The object's kind. Changing it through DruckObjectTyp resets no other field, so settings
        /// from an earlier kind, such as barcode values, remain on the object.
        /// </summary>
        DruckObjectTypen mDruckObjectTyp;
        string mValue;
        float mProportion;
        bool mProportionBehalten;
        /// <summary>
        /// Backing field for the Umbruch property. No property named Stretch exists, so this value
        /// is read and written only through Umbruch.
        /// </summary>
        bool mStretch;
        int mLinienBreite;
        Color mLinienFarbe;
        string mFontName;
        /// <summary>
        /// Kept as an int and exposed as System.Drawing.FontStyle by the FontStyle property. The
        /// default 0 equals FontStyle.Regular.
        /// </summary>
        int mFontStyle;
        Color mForeColor;
        int mTextAlign;
        string mDatenTyp;
        string mTabelle;
        int mZahlenformat;
        int mDatumsformat;
        bool mNichtdrucken;
        string mFeldname;
        string mBarcode;
        bool mChecksumAdd;
        float mNarrowBarWidth;
        bool mChecksumVisible;
        int mRotation;
        string mVariable;
        // 'Spezial-Formular',datum, jahr,Monat,...
        string mVariableTyp;
        string mChartTyp;
        bool mDreiDChart;

        //im Datagrid sichtbare felder für die Charts
        string mDatenTyp2;
        /// <summary>
        /// The second and third sets mirror Tabelle, DatenTyp and Feldname field by field. No code
        /// here ties them to a particular ChartTyp value or checks that they are filled.
        /// </summary>
        string mTabelle2;
        string mFeldname2;

        string mDatenTyp3;
        string mTabelle3;
        string mFeldname3;

        bool mLegend;
        string mTitel;
        /// <summary>
        /// MinBreite and MaxBreite are independent floats that both start at 0. Nothing here
        /// compares them with each other or relates them to Width.
        /// </summary>
        float mMinBreite;
        float mMaxBreite;

        //Im dialog Druckobjekte anlegen sichtbare Felder.
        string mBeschriftung;
        bool mWerteInProzent;
        bool mWertundProzent;
        float mStellenAb;
        bool mWoche;
        // Gibt an wie die Daten einzulesen sind im Bsp für Säulendiagramme wo die Y-Achsen-Werte angezeigt werden sollen.
        string mManuellTyp;
        string mBeschriftungXAchse;
        string mBeschriftungYAchse;
        bool mRahmenLegende;
        /// <summary>
        /// Position and size are stored as floats exactly as assigned. No unit conversion or
        /// clipping happens here, so all four must be given in whatever unit the caller's drawing
        /// code uses.
        /// </summary>
        float mTop;
        float mLeft;
        float mHeight;
        float mWidth;
        float mFontSize;
        string mTextReal;
        bool mVariableIstLeer;
        bool mSenkrecht;
        #region methods


        /// <summary>
        /// Strings start as "" rather than null, so string properties of a fresh object can be
        /// compared or concatenated without null checks. An object loaded through LoadState gets
        /// its values from the file instead, because BinaryFormatter does not run this constructor.
        /// </summary>
        public ClsLayoutPrintObjekt()
        {
            mDruckObjectTyp = DruckObjectTypen.Text;
            mValue = "";
            mProportion = 0;
            mProportionBehalten = false;
            // Umbruch starts as true; it is the only bool field here whose default is true.
            mStretch = true;
            // Lines and text start one unit wide and black. Linienfarbe and ForeColor are separate
            // fields, so changing one leaves the other unchanged.
            mLinienBreite = 1;
            mLinienFarbe = Color.Black;
            // Stored only as a name. Nothing here checks that a font with this name exists.
            mFontName = "Microsoft Sans Serif";
            mFontStyle = 0;
            mForeColor = Color.Black;
            mTextAlign = 0;
            mDatenTyp = "";
            mTabelle = "";
            mZahlenformat = 0;
            mDatumsformat = 0;
            mNichtdrucken = false;
            mFeldname = "";
            mBarcode = "";
            mChecksumAdd = false;
            mNarrowBarWidth = 0;
            mChecksumVisible = false;
            mRotation = 0;
            mVariable = "";
            mVariableTyp = "";
            mChartTyp = "";
            mDreiDChart = false;
            mDatenTyp2 = "";
            mTabelle2 = "";
            mFeldname2 = "";
            mDatenTyp3 = "";
            mTabelle3 = "";
            mFeldname3 = "";
            mLegend = false;
            mTitel = "";
            mMinBreite = 0;
            mMaxBreite = 0;
            mBeschriftung = "";
            mWerteInProzent = false;
            mWertundProzent = false;
            mStellenAb = 0;
            mWoche = false;
            mManuellTyp = "";
            mBeschriftungXAchse = "";
            mBeschriftungYAchse = "";
            mRahmenLegende = false;
            this.mTop = 0;
            this.mLeft = 0;
            this.mHeight = 0;
            this.mWidth = 0;
            // FontSize is the only float field with a nonzero default; position, size, Proportion,
            // NarrowBarWidth, MinBreite, MaxBreite and StellenAb all start at 0.
            this.mFontSize = 10;
            this.mTextReal = "";
            mVariableIstLeer = false;
            mSenkrecht = false;
        }
        #endregion
        #region properties
        public bool VariableIstLeer
        {
            get
            {
                return mVariableIstLeer;
            }
            set
            {
                mVariableIstLeer = value;
            }
        }
        /// speichert Real Value als String 
        public string TextReal
        {
            get
            {
                return mTextReal;
            }
            set
            {
                mTextReal = value;
            }
        }
        public float Width
        {
            get
            {
                return mWidth;
            }
            set
            {
                mWidth = value;
            }
        }
        public float Height
        {
            get
            {
                return mHeight;
            }
            set
            {
                mHeight = value;
            }
        }
        public float Left
        {
            get
            {
                return mLeft;
            }
            set
            {
                mLeft = value;
            }
        }
        public float Top
        {
            get
            {
                return mTop;
            }
            set
            {
                mTop = value;
            }
        }
        public float FontSize
        {
            get
            {
                return mFontSize;
            }
            set
            {
                mFontSize = value;
            }
        }
        public bool Nichtdrucken
        {
            get
            {
                return mNichtdrucken;
            }
            set
            {
                mNichtdrucken = value;
            }
        }
        public string Feldname
        {
            get
            {
                return mFeldname;
            }
            set
            {
                mFeldname = value;
            }
        }
        /// Datumsformat
        public int Datumsformat
        {
            get
            {
                return mDatumsformat;
            }
            set
            {
                mDatumsformat = value;
            }
        }
        public int Zahlenformat
        {
            get
            {
                return mZahlenformat;
            }
            set
            {
                mZahlenformat = value;
            }
        }
        public string Tabelle
        {
            get
            {
                return mTabelle;
            }
            set
            {
                mTabelle = value;
            }
        }
        public string DatenTyp
        {
            get
            {
                return mDatenTyp;
            }
            set
            {
                mDatenTyp = value;
            }
        }
        public string FontName
        {
            get
            {
                return mFontName;
            }
            set
            {
                mFontName = value;
            }
        }
        /// Umbruch oder nicht
        public bool  Umbruch{
            get
            {
                // Returns mStretch, so Umbruch and the wrapping default set in the constructor are
                // the same value.
                return mStretch;
            }
            set
            {
                mStretch = value;
            }
        }
        public int TextAlign
        {
            get
            {
                return mTextAlign;
            }
            set
            {
                mTextAlign = value;
            }
        }
        
        public int LinienBreite
        {
            get
            {
                return mLinienBreite;
            }
            set
            {
                mLinienBreite = value;
            }
        }
        /// Gestaltet den anzuzeigenden Text
        public string Value
        {
            get
            {
                return mValue;
            }
            set
            {
                mValue = value;
            }
        }

        ///ProportionBehalten zB Foto es darf nicht aus dem baseobjekt ausbrechen
        public bool ProportionBehalten
        {
            get
            {
                return mProportionBehalten;
            }
            set
            {
                mProportionBehalten = value;
            }
        }
        /// Verehrltnis von Breite und Höhe zB fürs Foto
        public float Proportion
        {
            get
            {
                // Stored as given. No code here computes it from Width and Height or applies it
                // when ProportionBehalten is true, so a caller that changes the size must update
                // this value itself.
                return mProportion;
            }
            set
            {
                mProportion = value;
            }
        }
        public Color Linienfarbe
        {
            get
            {
                return mLinienFarbe;
            }
            set
            {
                mLinienFarbe = value;
            }
        }
        public Color ForeColor
        {
            get
            {
                return mForeColor;
            }
            set
            {
                mForeColor = value;
            }
        }
        /// FontStyle for text (normal, etc.)
        public System.Drawing.FontStyle FontStyle
        {
            get
            {
                // The stored int is cast back without validation, so any combination of flag bits
                // comes back as a FontStyle value. Example: Bold (1) combined with Italic (2) is
                // stored as 3 and returned as Bold, Italic; adding Underline (4) gives 7.
                return (System.Drawing.FontStyle)mFontStyle;
            }
            set
            {
                // Casting the flags enum to int keeps every bit, so combined styles survive both
                // the property round trip and the binary save unchanged.
                mFontStyle = (int)value;
            }
        }

        public DruckObjectTypen DruckObjectTyp
        {
            get
            {
                return mDruckObjectTyp;
            }
            set
            {
                mDruckObjectTyp = value;
            }
        }
        /// Barcode, welcher gedruckt werden soll
        public string Barcode
        {
            get
            {
                return mBarcode;
            }
            set
            {
                mBarcode = value;
            }
        }
        public bool ChecksumAdd
        {
            get
            {
                return mChecksumAdd;
            }
            set
            {
                mChecksumAdd = value;
            }
        }

        public float NarrowBarWidth
        {
            get
            {
                return mNarrowBarWidth;
            }
            set
            {
                mNarrowBarWidth = value;
            }
        }

        public bool ChecksumVisible
        {
            get
            {
                return mChecksumVisible;
            }
            set
            {
                mChecksumVisible = value;
            }
        }

        public int Rotation
        {
            get
            {
                // Rotation starts at 0 and is independent of Senkrecht and of the TextVertical and
                // VariableVertical kinds. Nothing in this class keeps these three consistent with
                // each other.
                return mRotation;
            }
            set
            {
                mRotation = value;
            }
        }
        
        /// das wird im Dialog Drucbobjekt einfügen angezegit.
        public bool DreiDChart
        {
            get
            {
                return mDreiDChart;
            }
            set
            {
                mDreiDChart = value;
            }
        }

        public string ChartTyp
        {
            get
            {
                return mChartTyp;
            }
            set
            {
                mChartTyp = value;
            }
        }
        /// Datenfelder Name der Tabelle Säulen/Liniendiagramm Y-Achse
        public string Tabelle2
        {
            get
            {
                return mTabelle2;
            }
            set
            {
                mTabelle2 = value;
            }
        }

        public string DatenTyp2
        {
            get
            {
                return mDatenTyp2;
            }
            set
            {
                mDatenTyp2 = value;
            }
        }

        public string Feldname2
        {
            get
            {
                return mFeldname2;
            }
            set
            {
                mFeldname2 = value;
            }
        }

        public string Tabelle3
        {
            get
            {
                return mTabelle3;
            }
            set
            {
                mTabelle3 = value;
            }
        }

        public string DatenTyp3
        {
            get
            {
                return mDatenTyp3;
            }
            set
            {
                mDatenTyp3 = value;
            }
        }

        public string Feldname3
        {
            get
            {
                return mFeldname3;
            }
            set
            {
                mFeldname3 = value;
            }
        }

        public string Titel
        {
            get
            {
                return mTitel;
            }
            set
            {
                mTitel = value;
            }
        }

        public bool Legend
        {
            get
            {
                return mLegend;
            }
            set
            {
                mLegend = value;
            }
        }

        public float MinBreite
        {
            get
            {
                return mMinBreite;
            }
            set
            {
                mMinBreite = value;
            }
        }

        public float MaxBreite
        {
            get
            {
                return mMaxBreite;
            }
            set
            {
                mMaxBreite = value;
            }
        }
        public string Beschriftung
        {
            get
            {
                return mBeschriftung;
            }
            set
            {
                mBeschriftung = value;
            }
        }
        public bool WerteInProzent
        {
            get
            {
                return mWerteInProzent;
            }
            set
            {
                mWerteInProzent = value;
            }
        }
        public bool WertundProzent
        {
            get
            {
                return mWertundProzent;
            }
            set
            {
                mWertundProzent = value;
            }
        }

        public float StellenAb
        {
            get
            {
                // A plain float starting at 0 with no range check, unlike the int-coded
                // Zahlenformat and Datumsformat.
                return mStellenAb;
            }
            set
            {
                mStellenAb = value;
            }
        }

        public string ManuellTyp
        {
            get
            {
                return mManuellTyp;
            }
            set
            {
                mManuellTyp = value;
            }
        }

        public bool Woche
        {
            get
            {
                return mWoche;
            }
            set
            {
                mWoche = value;
            }
        }

        public bool RahmenLegende
        {
            get
            {
                return mRahmenLegende;
            }
            set
            {
                mRahmenLegende = value;
            }
        }

        public string BeschriftungXAchse
        {
            get
            {
                return mBeschriftungXAchse;
            }
            set
            {
                mBeschriftungXAchse = value;
            }
        }
        public string BeschriftungYAchse
        {
            get
            {
                return mBeschriftungYAchse;
            }
            set
            {
                mBeschriftungYAchse = value;
            }
        }

        public bool Senkrecht
        {
            get
            {
                return mSenkrecht;
            }
            set
            {
                mSenkrecht = value;
            }
        }
        #endregion
        #region Enums
        /// <summary>
        /// The members take the values 0 to 7 in this order. These numbers are what saved layouts
        /// store, so inserting a member anywhere but the end would change how existing files read.
        /// </summary>
        public enum DruckObjectTypen
        {
            Text,
            Variable,
            Bild,
            Linie,
            Barcode,
            Chart,
            TextVertical,
            VariableVertical,
            /// <summary>
            /// Platzhalter is an alias equal to Variable (value 1), not a new kind. A switch with
            /// case labels for both would not compile, because the compiler rejects duplicate case
            /// values.
            /// </summary>
            Platzhalter = Variable
        }
        #endregion
    }
}
