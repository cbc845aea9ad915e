using System;

namespace WibuLcGatewayApi
{
    /// <summary>
    /// One licence of a ticket. actionmask holds the Action flags of what the gateway offers for
    /// it next; cmcontainer is "" while it is not activated.
    /// </summary>
    public class JsonLicense
    {
        [Flags]
        public enum Action
        {
            None = 0,
            Activate = 1,
            Deactivate = 2,
            Confirm = 4,
            Replace = 8,
            ToBeReplaced = 16,
            Withdraw = 32,
            AutoUpdate = 64
        }

        public string id = "";
        public string itemid = "";
        public string name = "";
        public string cmcontainer = "";
        public int actionmask;

        public bool ActionActivate => HasAction(Action.Activate);
        public bool ActionDeactivate => HasAction(Action.Deactivate);
        public bool ActionConfirm => HasAction(Action.Confirm);
        public bool ActionReplace => HasAction(Action.Replace);
        public bool ActionToBeReplaced => HasAction(Action.ToBeReplaced);
        public bool ActionWithdraw => HasAction(Action.Withdraw);
        public bool ActionAutoUpdate => HasAction(Action.AutoUpdate);

        private bool HasAction(Action action)
        {
            return (actionmask & (int)action) != 0;
        }
    }
}
