namespace SoldeTec {
	// Represents an menu item which fired event when is clicked.
	public class MenuItem : ItemBase {
		// Fired when item is clicked
		public event MenuItemClickHandler OnClick;
		
        private string _Title;
        private object _Tag;
        private string _IconName;
        private string _Name;
        
        public string Title {
            get { return _Title; }
            set { _Title = value; }
        }

        public object Tag {
            get { return _Tag; }
            set { _Tag = value; }
        }

        public string IconName {
            get { return _IconName; }
            set { _IconName = value; }
        }

        public string Name {
            get { return _Name; }
            set { _Name = value; }
        }

        public MenuItem(string name, string title, string iconName, object tag, object parent) : base(parent) {
            _Name = name;
            _Title = title;
            _IconName = iconName;
            _Tag = tag;
        }
        
		// Use this method to force click event
		// {source} - Source on which event is called
		public void Click(object source) {
			if(OnClick != null) {
				OnClick(this, source);
			}
		}
	}
}
