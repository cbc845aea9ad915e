/*
 * Group object whose description is its name followed by its comment, or by the translated
 * not-exists word when Segno is -1.
 */
using System;
using Lanvono.Dialogs.Common.Helpers;

namespace MillingParamsDotNet
{
    public class PepsGroup : PepsObject
    {
        public PepsGroup()
            : base(PepsObjectType.GROUP)
        {
        }

        public override string GetDescription()
        {
            String tRes = "";

            // A Segno of -1 marks a missing group.
            if (Segno != -1)
            {
                tRes = Name + " " + GetComment();
            }
            else
            {
                tRes = Name + " " + Translation.Instance.GetTranslation("WORDS.NOTEXISTS", "");
            }

            GC.KeepAlive(this);
            return tRes;
        }
    }
}
