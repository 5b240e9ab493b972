/*
 * Combines a user's identity and contact fields with login statistics, namely a count of logins
 * and the most recent login time, as a baseView row. It sets the base flags HasCreatedColumns and
 * HasLastModifiedColumns to false.
 */
namespace SELDEVEX
{
    using System;

    using System.ComponentModel.DataAnnotations;
    using System.Web;

    public class vUserStatsView : baseView
    {
 
   
           	[Required()]
   			public  int
   				UserID {
     
                get; set; 
   
                }          
        
     /// <summary>
     /// Required makes a null, empty or whitespace-only name fail validation, and StringLength(24)
     /// limits non-null values to 24 characters.
     /// </summary>
     [StringLength(24) ]
   			[Required()]
   			public  string
   				UserName {
     
                get; set; 
   
                }      
        
     [StringLength(24) ]
   			[Required()]
   			public  string
   				Title {
     
                get; set; 
   
                }      
        
     [StringLength(100) ]
   			[Required()]
   			public  string
   				Forenames {
     
                get; set; 
   
                }      
        
     [StringLength(100) ]
   			[Required()]
   			public  string
   				Surname {
     
                get; set; 
   
                }      
        
     [StringLength(100) ]
   			[Required()]
   			public  string
   				EmailAddress {
     
                get; set; 
   
                }      
            [StringLength(15)]
   			public  string
   				MobileTelephone {
     
                get; set; 
   
                }      
        
   
   
           	[Required()]
   			public  Boolean
   				Enabled {
     
                get; set; 
   
                }          
        
   
   
   			/// <summary>
   			/// This Int32 has no Required. It cannot be null, so an unset count reads as zero.
   			/// </summary>
   			public Int32
   				CountOfLogins {
     
                get; set; 
   
                }      
            
   
   
           	    public  int?
   				PermissionGroupTypeID {
     
                get; set; 
   
                }     
        
   
   
           	    /// <summary>
           	    /// Nullable, so a null LastLogin passes validation and is distinct from any actual
           	    /// DateTime.
           	    /// </summary>
           	    public  DateTime?
   				LastLogin {
     
                get; set; 
   
                }     


        /// <summary>
        /// Returns a constant false regardless of the row's values, and the last-modified flag
        /// below does the same.
        /// </summary>
        public override bool HasCreatedColumns
        {
            get { return false; }
        }

        public override bool HasLastModifiedColumns
        {
            get { return false; }
        }

    }
}
