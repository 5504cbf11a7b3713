/*
 * Holds the keyboard shortcuts for a set of actions, one entry per ShortcutType, each of which can
 * also be bound to a segment. A new ShortcutList fills itself with default Alt key combinations,
 * so FromXml only overrides the entries found in the XML and the others keep their defaults.
 * SetShortcut is the single path that adds or rebinds entries, and GetFromType finds them by type.
 * Shortcut forwards change notifications from its Segment as a Name change so bound views refresh
 * the display text. ToXml and FromXml round-trip the key data, type and segment of each row.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Media;

using WPFCommon;
using LngSelect;
using static Common.Data.XML;

namespace Shortcuts
{
    /// <summary>
    /// ToXml stores these numeric values in the type field and FromXml casts them back, so
    /// reordering or inserting members changes how saved lists load.
    /// </summary>
    public enum ShortcutType
    {
        NONE,
        NEXT_PATENT,
        PREV_PATENT,
        NEXT_IMAGE,
        PREV_IMAGE,
        SET_READ,
        SET_NOTREL,
        SET_UNREAD,
        SEGMENT_ASSIGN1,
        SEGMENT_ASSIGN2,
        SEGMENT_ASSIGN3,
        SEGMENT_ASSIGN4,
        SEGMENT_ASSIGN5
    }

    /// <summary>
    /// Id and Name raise change notifications, which the owning Shortcut listens to in order to
    /// refresh its display name. An Id of zero or less, or an empty name, counts as no segment in
    /// GetSegmentShortcutName.
    /// </summary>
    public class Segment : BaseViewModel
    {
        private long _id;
        private string _name = "";

        public long Id
        {
            get { return _id; }
            set
            {
                _id = value;
                OnPropertyChanged("Id");
            }
        }
        public string Name
        {
            get { return _name; }
            set
            {
                _name = value;
                OnPropertyChanged("Name");
            }
        }

        public Segment(long inID, string inName)
        {
            this.Id = inID;
            this.Name = inName;
        }
    }

    public class Shortcut : BaseViewModel
    {
        private Keys mKeyData;
        private ShortcutType mShortcutType;

        private Segment _mSegment;
        private bool _isSelected;
        private Brush _backGround;

        /// <summary>
        /// Moves the notification subscription from the old segment to the new one, so only the
        /// current segment's changes reach SegmentChanged.
        /// </summary>
        private Segment mSegment
        {
            get { return _mSegment; }
            set
            {
                if (_mSegment != null)
                {
                    _mSegment.PropertyChanged -= SegmentChanged;
                }
                _mSegment = value;
                if (_mSegment != null)
                {
                    _mSegment.PropertyChanged += SegmentChanged;
                }
            }
        }

        public Shortcut(Keys inKeyData, ShortcutType inShortcutType)
        {
            mKeyData = inKeyData;
            mShortcutType = inShortcutType;
            // Starts with an unset segment (Id -1, empty name), which GetSegmentShortcutName shows
            // as the bracketed placeholder.
            mSegment = new Segment(-1, "");
            _isSelected = false;
            _backGround = Brushes.Transparent;
        }

        /// <summary>
        /// Any segment property change is reported as a Name change, because Name is built from the
        /// segment's name for the segment-assign types.
        /// </summary>
        private void SegmentChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged("Name");
        }

        public Keys KeyData
        {
            get { return mKeyData; }
            set
            {
                mKeyData = value;
                // ShortCutString is derived from the key data, so the change is reported under
                // that property name.
                OnPropertyChanged("ShortCutString");
            }
        }
        public Segment Segment
        {
            get { return mSegment; }
        }
        public ShortcutType ShortCutType
        {
            get { return mShortcutType; }
        }
        public string Name
        {
            get { return GetName(); }
        }
        public string ShortCutString
        {
            get { return this.ToString(); }
        }

        // UI
        public bool IsSelected
        {
            get { return _isSelected; }
            set
            {
                _isSelected = value;
                OnPropertyChanged("IsSelected");
            }
        }
        public Brush BackGround
        {
            get { return _backGround; }
            set
            {
                _backGround = value;
                OnPropertyChanged("BackGround");
            }
        }

        public override string ToString()
        {
            return KeyDataToString(mKeyData);
        }
        /// <summary>
        /// KeysConverter names the modifiers and the key, e.g. Alt+E for Keys.E | Keys.Alt. When
        /// the key itself is a modifier key, as when only Ctrl is pressed in the view, that part is
        /// stripped so the text shows just the modifier.
        /// </summary>
        public static string KeyDataToString(Keys keyData)
        {
            KeysConverter keysConverter = new KeysConverter();
            string txt = keysConverter.ConvertToString(keyData);
            txt = txt.Replace("+ControlKey", "");
            txt = txt.Replace("+ShiftKey", "");
            txt = txt.Replace("+Menu", "");
            return txt;
        }
        /// <summary>
        /// Gives the copy its own Segment with the same Id and Name instead of sharing the
        /// instance, so editing the copy's segment leaves this one unchanged.
        /// </summary>
        public Shortcut Clone()
        {
            Shortcut newSC = new Shortcut(mKeyData, mShortcutType);
            newSC.Segment.Id = this.Segment.Id;
            newSC.Segment.Name = this.Segment.Name;

            return newSC;
        }

        /// <summary>
        /// Action types map to fixed localised strings, every segment-assign type uses the segment
        /// text, and NONE falls through to the enum name.
        /// </summary>
        private string GetName()
        {
            switch (this.ShortCutType)
            {
                case ShortcutType.NEXT_PATENT:
                    return LocalisationDb.GetLng(7128);
                case ShortcutType.PREV_PATENT:
                    return LocalisationDb.GetLng(7129);
                case ShortcutType.NEXT_IMAGE:
                    return LocalisationDb.GetLng(7130);
                case ShortcutType.PREV_IMAGE:
                    return LocalisationDb.GetLng(7131);
                case ShortcutType.SET_READ:
                    return LocalisationDb.GetLng(7132);
                case ShortcutType.SET_NOTREL:
                    return LocalisationDb.GetLng(7133);
                case ShortcutType.SET_UNREAD:
                    return LocalisationDb.GetLng(7136);
                case ShortcutType.SEGMENT_ASSIGN1:
                    return GetSegmentShortcutName();
                case ShortcutType.SEGMENT_ASSIGN2:
                    return GetSegmentShortcutName();
                case ShortcutType.SEGMENT_ASSIGN3:
                    return GetSegmentShortcutName();
                case ShortcutType.SEGMENT_ASSIGN4:
                    return GetSegmentShortcutName();
                case ShortcutType.SEGMENT_ASSIGN5:
                    return GetSegmentShortcutName();
                default:
                    return this.ShortCutType.ToString();
            }
        }
        private string GetSegmentShortcutName()
        {
            // Both a positive Id and a non-empty name are needed; the initial Segment(-1, "") or a
            // reset to Id 0 gives the bracketed placeholder.
            if (this.Segment.Id > 0 & this.Segment.Name.Length > 0)
            {
                return LocalisationDb.GetLng(2836) + ": " + this.Segment.Name; // Segment
            }
            else
            {
                return "<" + LocalisationDb.GetLng(2836) + ">"; // Segment
            }
        }
    }

    public class ShortcutList : IEnumerable
    {
        private List<Shortcut> mList;
        /// <summary>
        /// Created during the type's static initialisation, so DefaultList holds the default
        /// bindings unless a caller rebinds them.
        /// </summary>
        private static ShortcutList m_defaultlist = new ShortcutList();

        public ShortcutList()
        {
            mList = new List<Shortcut>();
            // Every list starts with the defaults, and the reset button in the view relies on this
            // to read the default keys.
            InitDefaultList();
        }
        private void InitDefaultList()
        {
            SetShortcut(Keys.E | Keys.Alt, ShortcutType.NEXT_PATENT);
            SetShortcut(Keys.Q | Keys.Alt, ShortcutType.PREV_PATENT);
            SetShortcut(Keys.L | Keys.Alt, ShortcutType.NEXT_IMAGE);
            SetShortcut(Keys.K | Keys.Alt, ShortcutType.PREV_IMAGE);
            SetShortcut(Keys.A | Keys.Alt, ShortcutType.SET_UNREAD);
            SetShortcut(Keys.S | Keys.Alt, ShortcutType.SET_READ);
            SetShortcut(Keys.D | Keys.Alt, ShortcutType.SET_NOTREL);
            SetShortcut(Keys.NumPad1 | Keys.Alt, ShortcutType.SEGMENT_ASSIGN1);
            SetShortcut(Keys.NumPad2 | Keys.Alt, ShortcutType.SEGMENT_ASSIGN2);
            SetShortcut(Keys.NumPad3 | Keys.Alt, ShortcutType.SEGMENT_ASSIGN3);
            SetShortcut(Keys.NumPad4 | Keys.Alt, ShortcutType.SEGMENT_ASSIGN4);
            SetShortcut(Keys.NumPad5 | Keys.Alt, ShortcutType.SEGMENT_ASSIGN5);
        }
        /// <summary>
        /// Keeps at most one entry per type. An existing entry only gets new key data, which raises
        /// its change notification, and a missing one is appended. The lookup and the append happen
        /// under one lock on the list, so two calls for the same type cannot both append.
        /// </summary>
        public void SetShortcut(Keys inKeyData, ShortcutType inShortcutType)
        {
            lock (mList)
            {
                Shortcut sc = GetFromType(inShortcutType);
                if (sc == null)
                {
                    sc = new Shortcut(inKeyData, inShortcutType);
                    mList.Add(sc);
                }
                else
                {
                    sc.KeyData = inKeyData;
                }
            }
        }
        /// <summary>
        /// Linear search that returns the first entry of the given type, or null when the list has
        /// none.
        /// </summary>
        public Shortcut GetFromType(ShortcutType inShortcutType)
        {
            foreach (Shortcut sc in mList)
            {
                if (sc.ShortCutType == inShortcutType)
                {
                    return sc;
                }
            }
            return null;
        }

        // IEnumerable
        public IEnumerator GetEnumerator()
        {
            return mList.GetEnumerator();
        }

        public int Count
        {
            get { return mList.Count; }
        }
        public Shortcut this[int index]
        {
            get { return mList[index]; }
        }

        public static ShortcutList DefaultList
        {
            get { return m_defaultlist; }
        }

        // To/From XML
        // Converts the list of shortcuts to XML
        public string ToXml()
        {
            // Writes one row per shortcut with the key flags and the type as integers; e.g. Alt+E
            // is Keys.E (69) | Keys.Alt (262144), stored as 262213.
            Manager xmlMan = new Manager();
            xmlMan.AddTable("Shortcuts");
            xmlMan.AddField("keyData");
            xmlMan.AddField("type");
            xmlMan.AddField("sgtId");
            xmlMan.AddField("sgtNme");

            foreach (Shortcut sc in mList)
            {
                xmlMan.AddNew();
                xmlMan.set_ValNum("keyData", (int)sc.KeyData);
                xmlMan.set_ValNum("type", (int)sc.ShortCutType);
                xmlMan.set_ValNum("sgtId", sc.Segment.Id);
                xmlMan.set_ValStr("sgtNme", sc.Segment.Name);
            }
            return xmlMan.Source;
        }
        public void FromXml(string xml)
        {
            // Invalid XML or a missing Shortcuts table leaves the list as it is.
            Manager xmlMan = new Manager(xml);
            if (xmlMan.IsValid && xmlMan.SetTable("Shortcuts"))
            {
                while (!xmlMan.EOF)
                {
                    // The checked casts throw an overflow exception for stored numbers outside int
                    // range instead of wrapping. Calling SetShortcut first guarantees an entry for
                    // the row's type, so the lookup below finds it and the segment can be copied
                    // in. A later row with the same type overwrites an earlier one.
                    this.SetShortcut((Keys)checked((int)xmlMan.get_ValNum("keyData")), (ShortcutType)checked((int)xmlMan.get_ValNum("type")));
                    Shortcut sc = this.GetFromType((ShortcutType)checked((int)xmlMan.get_ValNum("type")));
                    sc.Segment.Id = xmlMan.get_ValNum("sgtId");
                    sc.Segment.Name = xmlMan.get_ValStr("sgtNme");
                    xmlMan.MoveNext();
                }
            }
        }
    }
}
