/*
 * Internal class holding a username, password and account number, all set by its only constructor.
 */
namespace ApiServices.Models
{
    class User
    {
        public string Username { get; set; }
        public string Password { get; set; }
        public int AccountNumber { get; set; }
        
        public User(string username, string password, int accountnumber)
        {
            Username = username;
            Password = password;
            AccountNumber = accountnumber;
        }	
    }
}
