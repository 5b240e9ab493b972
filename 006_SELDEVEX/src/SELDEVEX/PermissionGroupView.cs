/*
 * Carries a permission group's ID, name and group type ID as a baseView subclass, with data
 * annotations that a validator can check before the values are used.
 */
namespace SELDEVEX
{
    using System.ComponentModel.DataAnnotations;
    using System.Web;

    public class PermissionGroupView : baseView
    {
 
   
           	[Required()]
   			public  int
   				PermissionGroupID {
     
                get; set; 
   
                }          
        
     [StringLength(150) ]
   			[Required()]
   			public  string
   				PermissionGroupName {
     
                get; set; 
   
                }      
           
   
   
           	[Required()]
   			public  int
   				PermissionGroupTypeID {
     
                get; set; 
   
                }          


    }
}
