/*
 * Puts an import's type, its datasource connection details, its academic-year settings and the
 * status of its last import into one baseView row. The ImportDatasource-prefixed fields repeat the
 * academic-year choice at datasource level, next to the import's own UseCurrentAcademicYear and
 * AcademicYearID. Nullable IDs let the datasource and academic-year parts be null. The
 * StringLength attributes bound the non-null strings that validation accepts.
 */
namespace SELDEVEX
{
    using System;

    using System.ComponentModel.DataAnnotations;
    using System.Web;

    public class vImportView : baseView
    {
 
   
           	/// <summary>
           	/// Required on the int and Boolean members in this class never fails validation,
           	/// because these value types default to 0 or false rather than null.
           	/// </summary>
           	[Required()]
   			public  int
   				ImportID {
     
                get; set; 
   
                }          
        
   
   
           	[Required()]
   			public  int
   				ImportTypeID {
     
                get; set; 
   
                }          
        
     [StringLength(30)]
   			public  string
   				ImportTypeCode {
     
                get; set; 
   
                }      
            [StringLength(100)]
   			public  string
   				ImportTypeDescription {
     
                get; set; 
   
                }      
            
   
   
   			/// <summary>
   			/// Even without Required, this Boolean always holds a value, so it validates the same
   			/// way as the Required Booleans below.
   			/// </summary>
   			public Boolean
   				AcademicYearDependent {
     
                get; set; 
   
                }      
            
   
   
           	    /// <summary>
           	    /// Null passes validation here and in the other nullable IDs below; only a non-null
           	    /// value carries a key.
           	    /// </summary>
           	    public  int?
   				ImportDatasourceID {
     
                get; set; 
   
                }     
        
     [StringLength(50)]
   			public  string
   				Server {
     
                get; set; 
   
                }      
            [StringLength(128)]
   			public  string
   				DatabaseName {
     
                get; set; 
   
                }      
            [StringLength(201)]
   			public  string
   				ImportDatasourceDescription {
     
                get; set; 
   
                }      
            [StringLength(50)]
   			public  string
   				Username {
     
                get; set; 
   
                }      
            [StringLength(200)]
   			public  string
   				Password {
     
                get; set; 
   
                }      
            
   
   
   			public Boolean
   				WindowsAuthentication {
     
                get; set; 
   
                }      
            [StringLength(100)]
   			public  string
   				ImportDatasourceObjectName {
     
                get; set; 
   
                }      
        
   
   
           	    public  int?
   				ImportDatasourceTypeID {
     
                get; set; 
   
                }     
           
   
   
           	[Required()]
   			public  Boolean
   				DisableRecords {
     
                get; set; 
   
                }          
        
     [StringLength(50)]
   			public  string
   				ImportDatasourceTypeName {
     
                get; set; 
   
                }      
            
   
   
   			public Boolean
   				ImportDatasourceUseCurrentAcademicYear {
     
                get; set; 
   
                }      
            
   
   
           	    public  int?
   				ImportDatasourceAcademicYearID {
     
                get; set; 
   
                }     
        
     /// <summary>
     /// Holds at most five characters, the same limit as AcademicYearCode below.
     /// </summary>
     [StringLength(5)]
   			public  string
   				ImportDatasourceAcademicYearCode {
     
                get; set; 
   
                }      
        
   
   
           	[Required()]
   			public  Boolean
   				UseCurrentAcademicYear {
     
                get; set; 
   
                }          
        
   
   
           	    public  int?
   				AcademicYearID {
     
                get; set; 
   
                }     
        
     [StringLength(5)]
   			public  string
   				AcademicYearCode {
     
                get; set; 
   
                }      
           
   
   
           	[Required()]
   			public  Boolean
   				Enabled {
     
                get; set; 
   
                }          
        
     /// <summary>
     /// 2147483647 is int.MaxValue, so this StringLength sets no practical limit on the error text,
     /// and a null message also passes.
     /// </summary>
     [StringLength(2147483647)]
   			public  string
   				LastImportErrorMessage {
     
                get; set; 
   
                }      
        
   
   
           	    public  int?
   				LastImportHistoryStatusID {
     
                get; set; 
   
                }     
        
     /// <summary>
     /// This property has no Required, so a null status name validates, as do the other strings
     /// here without Required. StringLength only checks non-null values.
     /// </summary>
     [StringLength(50)]
   			public  string
   				LastImportHistoryStatusName {
     
                get; set; 
   
                }      


    }
}
