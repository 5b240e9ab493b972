using System;

namespace TC.DAL.Exceptions
{
    /// <summary>
    /// This Exception type is for those situations where data in required which should have been part of 
    /// the autherization token for example but didn't arrive correctly
    /// </summary>
    public class MissingDataException : Exception
    {
        public MissingDataException()
        {
        }

        public MissingDataException(string message)
            : base(message)
        {
        }
    }

    /// <summary>
    /// This Exception type is for those situations where the connection string was not found 
    /// </summary>
    public class MissingConnectionString : Exception
    {
        public MissingConnectionString()
        {
        }

        public MissingConnectionString(string message)
            : base(message)
        {
        }
    }


    /// <summary>
    /// This Exception type is for those situations no data found to load, for when we would normaly expect data 
    /// </summary>
    public class DataLoadException : Exception
    {
        public DataLoadException()
        {
        }

        public DataLoadException(string message)
            : base(message)
        {
        }
    }

    /// <summary>
    /// This Exception is for those instances where an exception has happened in the data methods and we cant explain it.  
    /// This is so that the program does not crash
    /// </summary>
    public class UnexpectedException : Exception
    {
        public UnexpectedException()
        {
        }

        public UnexpectedException(string message)
            : base(message)
        {
        }
    }

    /// <summary>
    /// Declared in this namespace, so it differs from System.Security.SecurityException; catch
    /// blocks must name the right one.
    /// </summary>
    public class SecurityException : Exception
    {
        public SecurityException()
        {
        }

        public SecurityException(string message)
            : base(message)
        {
        }
    }

}
