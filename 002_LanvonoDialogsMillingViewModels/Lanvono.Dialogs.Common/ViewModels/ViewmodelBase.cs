using System.ComponentModel;
using System.Windows;
using System.Xml.Linq;

namespace Lanvono.Dialogs.Common.ViewModels
{
    /// <summary>
    /// Base of the dialog view models: a tree of view models, each knowing its parent.
    /// </summary>
    public class ViewmodelBase : INotifyPropertyChanged
    {
        private Visibility _Visibility;

        private IDialogControl _MainCtrl;

        public ViewmodelBase(ViewmodelBase parent)
        {
            Parent = parent;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public ViewmodelBase Parent { get; private set; }

        public Visibility Visibility
        {
            get
            {
                return _Visibility;
            }
            set
            {
                _Visibility = value;
                OnPropertyChanged("Visibility");
            }
        }

        /// <summary>
        /// The dialog window. The host's dialog hands it to the root view model; children use their parent's.
        /// </summary>
        public IDialogControl MainCtrl
        {
            get
            {
                return _MainCtrl ?? Parent?.MainCtrl;
            }
            set
            {
                _MainCtrl = value;
            }
        }

        /// <summary>
        /// Resolves a path such as "../Name" or "../../Name": ".." steps to the parent, any other part to
        /// the ancestor's child view model held in the property of that name. Null when not found.
        /// </summary>
        public ViewmodelBase FindViewModel(string path)
        {
            ViewmodelBase vm = this;
            foreach ( string part in path.Split('/') )
            {
                if ( vm == null )
                {
                    return null;
                }
                vm = part == ".." ? vm.Parent : vm.GetType().GetProperty(part)?.GetValue(vm) as ViewmodelBase;
            }
            return vm;
        }

        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        public virtual void ModelToGui()
        {
        }

        public virtual void GuiToModel()
        {
        }

        public virtual void SetImage()
        {
        }

        public virtual XElement ToXML()
        {
            return null;
        }

        public virtual void FromXML(XElement xelem)
        {
        }
    }
}
