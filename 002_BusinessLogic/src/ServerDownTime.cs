using System;

using VelneZa;

namespace BusinessLogic
{
    public partial class ServerDownTime
    {
        /* attributes */
        protected DateTime m_Start;
        /// <summary>
        /// Flags are raised only in the setters and cleared by the nested converter's FromXml.
        /// </summary>
        protected bool m_Start_changed;
        protected DateTime m_End;
        protected bool m_End_changed;
        protected string m_Information;
        protected bool m_Information_changed;
        protected bool m_IsUpdate;
        protected bool m_IsUpdate_changed;
        /// <summary>
        /// Protected setter; the nested ServerDownTimeConverter can assign it when reading XML.
        /// </summary>
        public int ID
        {
            get;
            protected set;
        }
        public bool isReference
        {
            get;
            set;
        }
        public DateTime Start
        {
            get
            {
                return m_Start;
            }
            set
            {
                m_Start = value;
                m_Start_changed = true;
            }
        }
        public DateTime End
        {
            get
            {
                return m_End;
            }
            set
            {
                m_End = value;
                m_End_changed = true;
            }
        }
        public string Information
        {
            get
            {
                return m_Information;
            }
            set
            {
                m_Information = value;
                m_Information_changed = true;
            }
        }
        public bool IsUpdate
        {
            get
            {
                return m_IsUpdate;
            }
            set
            {
                m_IsUpdate = value;
                m_IsUpdate_changed = true;
            }
        }

        /* allg. Methods */
        public virtual bool Changed
        {
            get
            {
                // True as soon as any of the four setters has run since the last load.
                return m_Start_changed || m_End_changed || m_Information_changed || m_IsUpdate_changed;
            }
        }
        public virtual ServerDownTime GetReference()
        {
            // The copy serialises as ServerDownTimeReference with only the ID.
            return new ServerDownTime() { ID = (ID), isReference= true };
        }
        public static bool ListChanged(SList<ServerDownTime> list)
        {
            if (list.Changed()) return true;
            foreach (ServerDownTime item in list.GetItems())
            {
                if (item.Changed) return true;
            }
            return false;
        }
    }
}
