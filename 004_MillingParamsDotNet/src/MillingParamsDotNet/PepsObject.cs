using System;

namespace MillingParamsDotNet
{
    public enum PepsObjectType
    {
        GROUP,
        INST,
        POINT
    }

    /// <summary>
    /// An object of the engine's drawing, by name and segment number (Segno, -1 when the engine
    /// does not have it).
    /// </summary>
    public class PepsObject
    {
        protected String name = "";
        private String comment = "";
        private readonly PepsObjectType type;

        public PepsObject(PepsObjectType type)
        {
            this.type = type;
            Segno = -1;
        }

        public int Segno { get; set; }

        public String Name
        {
            get { return name; }
            set { name = value; }
        }

        public String Comment
        {
            set { comment = value; }
        }

        public String GetComment()
        {
            return comment;
        }

        public virtual string GetDescription()
        {
            return Name;
        }

        /// <summary>Frees engine memory (the engine's operator delete).</summary>
        public static unsafe void op_Delete(void* p)
        {
            PepsApi.Memory.Free(p);
        }
    }
}
