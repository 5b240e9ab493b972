/*
 * Holds one student grade's id, display names, points and no-grade flag for a view, and orders
 * instances by GradeName so lists of them can be sorted, with null or empty names placed first.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace BrileDor.Models
{
    public class StudentGradeViewModel : IComparable
    {
        public StudentGradeViewModel()
        {
        }


        /// <summary>
        /// Implementation of IComparable interface to enable sorting of the StudentGradeViewModel on GradeName
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public int CompareTo(Object obj)
        {
            // Starts at -1 so that a null or non-matching obj, whose cast or property access
            // throws into the empty catch, reports this instance as smaller.
            int c = -1;
            try
            {
                StudentGradeViewModel sgvm = (StudentGradeViewModel)obj;
                // Two empty names compare equal, and an empty name sorts before any non-empty one,
                // so "" against "A" gives -1.
                if (String.IsNullOrEmpty(this.GradeName) && String.IsNullOrEmpty(sgvm.GradeName))
                {
                    c = 0;
                }
                else if (String.IsNullOrEmpty(this.GradeName))
                {
                    c = -1;
                }
                else if (String.IsNullOrEmpty(sgvm.GradeName))
                {
                    c = 1;
                }
                else
                {
                    // String.CompareTo is culture-sensitive, so the order of names like "a" and
                    // "B" follows the current culture, not ordinal codes.
                    c = this.GradeName.CompareTo(sgvm.GradeName);
                }
            }
            catch
            {
            }
            return c;
        }


        /// <summary>
        /// Kept out of scaffolded views.
        /// </summary>
        [ScaffoldColumn(false)]
        public int GradeID { get; set; }
        [Display(Name = "GradeName"), DataType(DataType.Text), Editable(false)]
        public string GradeName { get; set; }
        [Display(Name = "DisplayGradeName"), DataType(DataType.Text), Editable(false)]
        public string DisplayGradeName { get; set; }
        [Display(Name = "Points"), Editable(false)]
        public decimal Points { get; set; }
        [Display(Name = "L2 Points"), Editable(false)]
        public string L2Points { get; set; }
        [Display(Name = "IsNoGrade"), Editable(false)]
        public string IsNoGrade { get; set; }
    }
}
