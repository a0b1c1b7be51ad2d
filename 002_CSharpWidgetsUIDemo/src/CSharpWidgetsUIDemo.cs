/*
 * Holds customer records and a ready-made list of sample customers for data binding. Customer only
 * stores values; CustomerCollection is a BindingList filled in its constructor with five customers
 * whose pictures load from resources embedded in the assembly. BindingList raises ListChanged when
 * items are added or removed. Edits to a Customer's properties raise nothing, since Customer has
 * no change notification.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using System.Reflection;

namespace CSharpWidgetsUIDemo
{
    #region ******************************************************* CLASSE Customer

    /// <summary>
    /// Only the two names are set at construction; the other strings stay null, Picture null and
    /// PrivateCustomer false until assigned.
    /// </summary>
    public class Customer
    {
        private string sCustomerLastName;
        private string sCustomerFirstName;
        private string sAddress1;
        private string sAddress2;
        private string sPostalCode;
        private string sCity;
        private string sCustomerFunction;
        private Bitmap oPicture;
        private bool bPrivateCustomer;

        /// <summary>
        /// Names are stored as given, with no check, so null or empty values are accepted.
        /// </summary>
        public Customer(string _LastName, string _FirstName)
        {
            this.sCustomerLastName = _LastName;
            this.sCustomerFirstName = _FirstName;
        }

        public string LastName
        {
            get { return this.sCustomerLastName; }
            set { this.sCustomerLastName = value; }
        }

        public string FirstName
        {
            get { return this.sCustomerFirstName; }
            set { this.sCustomerFirstName = value; }
        }

        public string Address1
        {
            get { return (this.sAddress1); }
            set { this.sAddress1 = value; }
        }

        public string Address2
        {
            get { return (this.sAddress2); }
            set { this.sAddress2 = value; }
        }

        public string PostalCode
        {
            get { return (this.sPostalCode); }
            set { this.sPostalCode = value; }
        }

        public string City
        {
            get { return this.sCity; }
            set { this.sCity = value; }
        }
        public string CustomerFunction
        {
            get { return this.sCustomerFunction; }
            set { this.sCustomerFunction = value; }
        }

        public Bitmap Picture
        {
            get { return this.oPicture; }
            set { this.oPicture = value; }
        }

        public bool PrivateCustomer
        {
            get { return this.bPrivateCustomer; }
            set { this.bPrivateCustomer = value; }
        }

        // ToString() sera utilisée par les objets associés
        public override string ToString()
        {
            // For "Anderson" and "Helena" this returns "Anderson, Helena"; a null name joins as an
            // empty string, giving for example ", Helena".
            return this.sCustomerLastName + ", " + this.sCustomerFirstName;
        }
    }
    #endregion

    #region ******************************************************* CLASSE CustomerCollection
    /// <summary>
    /// Items are filled in the constructor, so every new instance starts with the same five
    /// customers in the order they are added.
    /// </summary>
    public class CustomerCollection : BindingList<Customer>
    {

        public CustomerCollection()
            : base()
        {
            Customer oCust1 = new Customer("Anderson", "Helena");
            oCust1.City = "Los Angeles";
            oCust1.Address1 = "Santa Monica Blvd";
            oCust1.Address2 = "Suite 10";
            oCust1.PostalCode = "10390";
            // The resource name is the default namespace, folder and file name joined by dots. If
            // no resource matches, GetManifestResourceStream returns null and FromStream throws,
            // so the collection cannot be built. The stream stays open, as Image.FromStream needs
            // for the bitmap's lifetime.
            oCust1.Picture = (Bitmap)Image.FromStream(typeof(FormWidgets).Assembly.GetManifestResourceStream("CSharpWidgetsUIDemo.res.woman1.png"));
            this.Add(oCust1);

            // Reassigning oCust1 is safe because Add has already stored the previous customer's
            // reference in the list.
            oCust1 = new Customer("Smith", "Bob");
            oCust1.City = "San Francisco";
            oCust1.Address1 = "1334 Bayshore Highway";
            oCust1.Address2 = "";
            // Missing values here are empty strings, unlike unset fields such as CustomerFunction,
            // which stay null.
            oCust1.PostalCode = "";
            oCust1.Picture = (Bitmap)Image.FromStream(typeof(FormWidgets).Assembly.GetManifestResourceStream("CSharpWidgetsUIDemo.res.man1.png"));
            this.Add(oCust1);

            oCust1 = new Customer("Johnson", "Johana");
            oCust1.City = "Philadelphia";
            oCust1.Address1 = "Bayshill Road";
            oCust1.Address2 = "";
            oCust1.PostalCode = "";
            oCust1.Picture = (Bitmap)Image.FromStream(typeof(FormWidgets).Assembly.GetManifestResourceStream("CSharpWidgetsUIDemo.res.woman2.png"));
            this.Add(oCust1);

            oCust1 = new Customer("Brown", "John");
            oCust1.City = "Memphis";
            oCust1.Address1 = "1098 S Highland St";
            oCust1.Address2 = "";
            oCust1.PostalCode = "";
            oCust1.Picture = (Bitmap)Image.FromStream(typeof(FormWidgets).Assembly.GetManifestResourceStream("CSharpWidgetsUIDemo.res.man2.png"));
            this.Add(oCust1);

            oCust1 = new Customer("Williams", "Sarah");
            oCust1.City = "Boston";
            oCust1.Address1 = "100 Forest Ave";
            oCust1.Address2 = "";
            oCust1.PostalCode = "";
            oCust1.Picture = (Bitmap)Image.FromStream(typeof(FormWidgets).Assembly.GetManifestResourceStream("CSharpWidgetsUIDemo.res.woman3.png"));
            this.Add(oCust1);
        }

    }
    #endregion

}
