/*
 * Mutable pair of a string name and an int value. For example, NameValue("Low", 1).ToString()
 * gives name: 'Low', value: 1.
 */
namespace ActivityViews {
    public class NameValue {
        public int Value {
            get { return itemValue; }
            set { itemValue = value; }
        }

        public string Name {
            get { return itemName; }
            set { itemName = value; }
        }

        public NameValue() { }

        public NameValue(string name, int value) {
            itemName = name;
            itemValue = value;
        }

        public override string ToString() {
            return string.Format("name: '{0}', value: {1}", itemName, itemValue);
        }

        private int itemValue;
        private string itemName;
    }
}
