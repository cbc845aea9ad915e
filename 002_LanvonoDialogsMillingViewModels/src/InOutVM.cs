/*
 * Combines the entry, exit, extend and position view models into one in/out page and moves their
 * values between the milling parameter set and XML. The constructor builds the children, choosing
 * which sections are shown from the dialog's control type, and then calls ModelToGui. ModelToGui
 * and GuiToModel translate between parameter keys and the children's text and flag properties.
 * ToXML and FromXML do the same with attributes of an "InOut" element. Entry and exit types are
 * written nowhere; each is derived from whether the stored radius is zero.
 */
using System;
using System.Windows;
using System.Xml.Linq;

using Lanvono.Dialogs.Common.Helpers;
using Lanvono.Dialogs.Common.ViewModels;
using Lanvono.Peps.PepsSettings;

using MillingParamsDotNet;
using Parameter = MillingParamsDotNet.IExpertDialogData;

namespace Lanvono.Dialogs.Milling.ViewModels
{
    public class InOutVM : ViewmodelBase
    {

        #region Properties
        /// <summary>
        /// V.M. suffix InEntry
        /// </summary>

        public InOutEntryVM InOutEntry { get; set; }
        /// <summary>
        /// V.M. suffix InExit
        /// </summary>
        public InOutExitVM InOutExit { get; set; }

        /// <summary>
        /// V.M. suffix position
        /// </summary>
        public InOutPositionVM InOutPosition { get; set; }

        /// <summary>
        /// Visible only for the control types listed in the constructor switch; its start and end
        /// extensions are read and written only while visible.
        /// </summary>
        public InOutExtendVM InOutExtend { get; set; }

        /// <summary>
        /// Copied from the dialog info in the constructor and used for the visibility switch.
        /// </summary>
        public LanvonoControlType ControlType { get; set; }

        #endregion

        #region private members
        /// <summary>
        /// The parameter set that ModelToGui reads from and GuiToModel writes to.
        /// </summary>
        private Parameter Parameter { get; set; }
        /// <summary>
        /// Provides the control type and the help image shown by SetImage.
        /// </summary>
        protected PepsDialog DialogInfo { get; set; }
        #endregion

        #region Ctor

        public InOutVM(ViewmodelBase parent, Parameter parameter, PepsDialog dialoginfo)
            : base(parent)
        {

            try
            {
                DialogInfo = dialoginfo;
                Parameter = parameter;

                ControlType = DialogInfo.Type;

                // Order matters here. InOutExitVM's constructor looks up "../InOutEntry" and reads
                // its checkbox, so the entry must be assigned before the exit is created.
                InOutEntry = new InOutEntryVM(this);
                InOutExit = new InOutExitVM(this);
                InOutExtend = new InOutExtendVM(this);
                InOutPosition = new InOutPositionVM(this);

                // All three sections are shown by default; the switch below only changes sections
                // that differ per control type.
                InOutEntry.Visibility = Visibility.Visible;
                InOutExit.Visibility = Visibility.Visible;
                InOutPosition.Visibility = Visibility.Visible;

                switch ( ControlType )
                {
                    // geschlitztes Loch
                    case LanvonoControlType.thread_oval_hole_mill:
                        {
                            // For this control type the entry and exit sections are hidden and the
                            // extension is shown.
                            InOutEntry.Visibility = Visibility.Collapsed;
                            InOutExit.Visibility = Visibility.Collapsed;
                            InOutExtend.Visibility = Visibility.Visible;
                            break;
                        }
                    case LanvonoControlType.oval_hole:
                    case LanvonoControlType.thread_mill:
                        {
                            InOutExtend.Visibility = Visibility.Visible;
                            break;
                        }

                    // Every other control type hides the extension section, so its values are
                    // neither loaded nor saved.
                    default:
                        {
                            InOutExtend.Visibility = Visibility.Collapsed;
                            break;
                        }
                }

                // Runs only after visibility is set, because ModelToGui reads the extension values
                // only when that section is visible.
                ModelToGui();
            }
            catch ( Exception ex )
            {
                // The error is logged and rethrown, so the caller still sees the failure.
                PepsGlobals.Instance.Logger.WriteError("InOutVM: Error in CTOR", ex);
                throw;
            }

        }
        #endregion

        /// <summary>
        /// hole alle parameter aus dem tool undt tragt sie im V.M. ein
        /// </summary>
        public override void ModelToGui()
        {
            try
            {

                if ( InOutExtend.Visibility == Visibility.Visible )
                {
                    InOutExtend.ExtendStart = Parameter.GetDouble("w_extend_start").ToString();
                    InOutExtend.ExtendEnd = Parameter.GetDouble("w_extend_end").ToString();
                }

                // The radius is stored under "w_entry_type" and is set before EntryType so the
                // type setter sees the loaded value. For example, 3.5 gives radius "3.5" and type
                // 1, which keeps the radius. A missing value gives an empty string and type 0,
                // which then sets the radius to "0".
                InOutEntry.EntryRadius = Parameter.GetDouble("w_entry_type").ToString();
                // A null value counts as 0; any positive radius means type 1.
                InOutEntry.EntryType = ( Parameter.GetDouble("w_entry_type") ?? 0 ) > 0 ? 1 : 0;
                InOutEntry.TangentialCornersEntry.Checked = Parameter.GetBool("o_special_corner");

                InOutExit.ExitRadius = Parameter.GetDouble("w_exit_type").ToString();
                // Same derivation as the entry: a positive "w_exit_type" means type 1, and zero or
                // missing means type 0.
                InOutExit.ExitType = ( Parameter.GetDouble("w_exit_type") ?? 0 ) > 0 ? 1 : 0;


                // The overtravel field is shown and loaded only when the parameter set contains
                // that key.
                InOutExit.OverCutLengthVisible = Parameter.ExistsKey("w_overtravel");
                if ( InOutExit.OverCutLengthVisible )
                {
                    InOutExit.OverCutLength = Parameter.GetDouble("w_overtravel").ToString();
                }

                // The key contains a space; the same spelling is used in GuiToModel, ToXML and
                // FromXML.
                InOutExit.ExitEqualEntry.Checked = Parameter.GetBool("o_exit equal_entry");

                InOutPosition.InOutPositionIsChecked.Checked = Parameter.GetBool("o_inout_position_checked");
                // The start pair and the other three pairs depend on separate keys: "w_xs" for the
                // start, and "w_xentry" for entry, exit and end together.
                InOutPosition.StartVisible = Parameter.ExistsKey("w_xs");
                if ( InOutPosition.StartVisible )
                {
                    InOutPosition.StartX = Parameter.GetDouble("w_xs").ToString();
                    InOutPosition.StartY = Parameter.GetDouble("w_ys").ToString();
                }

                InOutPosition.EntryExitEndVisible = Parameter.ExistsKey("w_xentry");
                if ( InOutPosition.EntryExitEndVisible )
                {
                    InOutPosition.EndX = Parameter.GetDouble("w_xe").ToString();
                    InOutPosition.EndY = Parameter.GetDouble("w_ye").ToString();
                    InOutPosition.EntryX = Parameter.GetDouble("w_xentry").ToString();
                    InOutPosition.EntryY = Parameter.GetDouble("w_yentry").ToString();
                    InOutPosition.ExitX = Parameter.GetDouble("w_xexit").ToString();
                    InOutPosition.ExitY = Parameter.GetDouble("w_yexit").ToString();

                }

                // Called after all values are loaded.
                InOutExtend?.Refresh();
            }
            catch ( Exception ex )
            {
                PepsGlobals.Instance.Logger.WriteError("InOutVM: Error in ModelToGui", ex);
                throw;
            }
        }

        /// <summary>
        /// hole aus dem V.M. alle Parameter und trägt sie im Tool ein
        /// </summary>
        public override void GuiToModel()
        {
            try
            {
                // The entry radius text goes back under "w_entry_type"; EntryType itself is not
                // written.
                Parameter.SetDouble("w_entry_type", InOutEntry.EntryRadius.ToDoubleNullable());
                Parameter.SetBool("o_special_corner", InOutEntry.TangentialCornersEntry.Checked);

                // Extension values are written only while that section is visible, matching what
                // ModelToGui loaded.
                if ( InOutExtend.Visibility == Visibility.Visible )
                {
                    Parameter.SetDouble("w_extend_start", InOutExtend.ExtendStart.ToDoubleNullable());
                    Parameter.SetDouble("w_extend_end", InOutExtend.ExtendEnd.ToDoubleNullable());
                }

                // With the mirror flag checked, the entry radius is written for the exit too,
                // whatever the exit field currently holds.
                if ( InOutExit.ExitEqualEntry.Checked )
                {
                    Parameter.SetDouble("w_exit_type", InOutEntry.EntryRadius.ToDoubleNullable());
                }
                else
                {
                    Parameter.SetDouble("w_exit_type", InOutExit.ExitRadius.ToDoubleNullable());
                }

                // Written regardless of OverCutLengthVisible.
                Parameter.SetDouble("w_overtravel", InOutExit.OverCutLength.ToDoubleNullable());
                Parameter.SetBool("o_exit equal_entry", InOutExit.ExitEqualEntry.Checked);

                Parameter.SetBool("o_inout_position_checked", InOutPosition.InOutPositionIsChecked.Checked);
                // With the position checkbox unchecked, all eight coordinates are written as null
                // instead of their current text.
                if ( InOutPosition.InOutPositionIsChecked.Checked )
                {
                    Parameter.SetDouble("w_xe", InOutPosition.EndX.ToDoubleNullable());
                    Parameter.SetDouble("w_ye", InOutPosition.EndY.ToDoubleNullable());
                    Parameter.SetDouble("w_xs", InOutPosition.StartX.ToDoubleNullable());
                    Parameter.SetDouble("w_ys", InOutPosition.StartY.ToDoubleNullable());
                    Parameter.SetDouble("w_xentry", InOutPosition.EntryX.ToDoubleNullable());
                    Parameter.SetDouble("w_yentry", InOutPosition.EntryY.ToDoubleNullable());
                    Parameter.SetDouble("w_xexit", InOutPosition.ExitX.ToDoubleNullable());
                    Parameter.SetDouble("w_yexit", InOutPosition.ExitY.ToDoubleNullable());
                }
                else
                {
                    // Parameter löschen
                    Parameter.SetDouble("w_xe", null);
                    Parameter.SetDouble("w_ye", null);
                    Parameter.SetDouble("w_xs", null);
                    Parameter.SetDouble("w_ys", null);
                    Parameter.SetDouble("w_xentry", null);
                    Parameter.SetDouble("w_yentry", null);
                    Parameter.SetDouble("w_xexit", null);
                    Parameter.SetDouble("w_yexit", null);
                }
            }
            catch ( Exception ex )
            {
                PepsGlobals.Instance.Logger.WriteError("InOutVM: Error in GuiToModel", ex);
                throw;
            }
        }

        public override void SetImage()
        {
            InOutExtend?.Refresh();
            MainCtrl.HelpImage.SetImage(DialogInfo.Image);
        }

        /// <summary>
        /// Baue ein XML-Element aus dem V.M.
        /// </summary>
        public override XElement ToXML()
        {
            // Unlike GuiToModel, every attribute is written regardless of section visibility or
            // the position checkbox, using the same keys as the parameter set.
            XElement inout = new XElement("InOut");

            inout.Add(XHelper.CreateAttribute("w_entry_type", InOutEntry.EntryRadius));
            inout.Add(XHelper.CreateAttribute("o_special_corner", InOutEntry.TangentialCornersEntry.Checked));
            // Same rule as GuiToModel: a mirrored exit stores the entry radius.
            if ( InOutExit.ExitEqualEntry.Checked )
            {
                inout.Add(XHelper.CreateAttribute("w_exit_type", InOutEntry.EntryRadius));
            }
            else
            {
                inout.Add(XHelper.CreateAttribute("w_exit_type", InOutExit.ExitRadius));
            }

            inout.Add(XHelper.CreateAttribute("w_overtravel", InOutExit.OverCutLength));
            inout.Add(XHelper.CreateAttribute("o_exit equal_entry", InOutExit.ExitEqualEntry.Checked));

            inout.Add(XHelper.CreateAttribute("w_xe", InOutPosition.EndX));
            inout.Add(XHelper.CreateAttribute("w_ye", InOutPosition.EndY));
            inout.Add(XHelper.CreateAttribute("w_xs", InOutPosition.StartX));
            inout.Add(XHelper.CreateAttribute("w_ys", InOutPosition.StartY));
            inout.Add(XHelper.CreateAttribute("w_xentry", InOutPosition.EntryX));
            inout.Add(XHelper.CreateAttribute("w_yentry", InOutPosition.EntryY));
            inout.Add(XHelper.CreateAttribute("w_xexit", InOutPosition.ExitX));
            inout.Add(XHelper.CreateAttribute("w_yexit", InOutPosition.ExitY));
            inout.Add(XHelper.CreateAttribute("o_inout_position_checked", InOutPosition.InOutPositionIsChecked.Checked));

            return inout;

        }
        /// <summary>
        /// Lese die Werte aus einem XElement
        /// </summary>
        public override void FromXML(XElement xelem)
        {
            // Without an "InOut" child element, nothing is changed.
            XElement inout = xelem.Element("InOut");
            if ( inout != null )
            {
                // Each SetParameter call receives the current value, and its result replaces that
                // value.
                InOutEntry.EntryRadius = inout.SetParameter("w_entry_type", InOutEntry.EntryRadius);
                // Only the exact text "0" gives type 0. For example, "4" gives type 1 and the
                // radius stays "4". An empty radius also gives type 1, and the setter then
                // replaces it with the tool-based default from SetRadius when a diameter is found.
                InOutEntry.EntryType = InOutEntry.EntryRadius == "0" ? 0 : 1;
                InOutEntry.TangentialCornersEntry.Checked = inout.SetParameter("o_special_corner", InOutEntry.TangentialCornersEntry.Checked);

                // The exit-equals-entry state is taken from the XML here, because the flag itself
                // is loaded only afterwards.
                if ( inout.SetParameter("o_exit equal_entry", InOutExit.ExitEqualEntry.Checked) )
                {
                    // Copied from the already loaded entry, with the radius set first so the
                    // ExitType setter sees it.
                    InOutExit.ExitRadius = InOutEntry.EntryRadius;
                    InOutExit.ExitType = InOutEntry.EntryType;
                }
                else
                {
                    InOutExit.ExitRadius = inout.SetParameter("w_exit_type", InOutExit.ExitRadius);
                    InOutExit.ExitType = InOutExit.ExitRadius == "0" ? 0 : 1;
                }

                InOutExit.OverCutLength = inout.SetParameter("w_overtravel", InOutExit.OverCutLength);
                // Only now is the flag loaded into the checkbox itself.
                InOutExit.ExitEqualEntry.Checked = inout.SetParameter("o_exit equal_entry", InOutExit.ExitEqualEntry.Checked);

                InOutPosition.EndX = inout.SetParameter("w_xe", InOutPosition.EndX);
                InOutPosition.EndY = inout.SetParameter("w_ye", InOutPosition.EndY);
                InOutPosition.StartX = inout.SetParameter("w_xs", InOutPosition.StartX);
                InOutPosition.StartY = inout.SetParameter("w_ys", InOutPosition.StartY);
                InOutPosition.EntryX = inout.SetParameter("w_xentry", InOutPosition.EntryX);
                InOutPosition.EntryY = inout.SetParameter("w_yentry", InOutPosition.EntryY);
                InOutPosition.ExitX = inout.SetParameter("w_xexit", InOutPosition.ExitX);
                InOutPosition.ExitY = inout.SetParameter("w_yexit", InOutPosition.ExitY);
                // The checkbox is loaded last, after all coordinates.
                InOutPosition.InOutPositionIsChecked.Checked = inout.SetParameter("o_inout_position_checked",
                    InOutPosition.InOutPositionIsChecked.Checked);
            }

        }

    }
}
