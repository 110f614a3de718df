/*
 * Provides a fixed two-string array through a property.
 */
namespace DevExpress.UserSkins {
	public class Acctivate {
		public Acctivate() { }

		public string[] SkinInfo1 { 
				get { 
						// Each read builds a new array.
						return new string[] { 
								"Acctivate", 
								"acctivate."
						};
					}
			}
	}

}
