/*
 * Instance object whose description is its name, a semicolon and a space, then minRadien, or the
 * translated not-exists word when Segno is -1. Attrib is plain storage.
 */
using System;
using Lanvono.Dialogs.Common.Helpers;

namespace MillingParamsDotNet
{
    public class PepsInstance : PepsObject
    {
        private String minRadien = "";
        private int attrib = 0;

        public int Attrib
        {
            get { return attrib; }
            set { attrib = value; }
        }

        public PepsInstance()
            : base(PepsObjectType.INST)
        {
        }

        public override string GetDescription()
        {
            String tRes = "";

            if (Segno != -1)
            {
                // Example: Name "A1" with minRadien at its initial empty value gives "A1; ".
                tRes = Name + "; " + minRadien;
            }
            else
            {
                tRes = Name + "; " + Translation.Instance.GetTranslation("WORDS.NOTEXISTS", "");
            }

            GC.KeepAlive(this);
            return tRes;
        }
    }
}
