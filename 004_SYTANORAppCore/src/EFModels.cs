/*
 * Entity Framework Core model for a single SQLite key/value table, plus the context that opens it.
 * The constructor stores the file path, initializes the SQLite native bundle and creates the
 * database and schema if missing; OnConfiguring then builds the connection string from that stored
 * path.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using Microsoft.EntityFrameworkCore;
using System.ComponentModel.DataAnnotations;

namespace SPOT.App.Core
{
    [Table("KeyValuePair")]
    public class KeyValuePair
    {
        /// <summary>
        /// InstanceID is the identity primary key that the database generates; Key has no unique
        /// constraint in this model.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        [Key]
        public int InstanceID { get; set; }
        public string Key { get; set; }
        public string Value { get; set; }        
    }

    public class SYTANORTracDBContext : DbContext
    {
        public DbSet<KeyValuePair> KeyValuePairs { get; set; }

        private readonly string SQLiteDBPath;

        public SYTANORTracDBContext(string dbPath)
        {
            try
            {
                // The path must be assigned before EnsureCreated, because that call runs
                // OnConfiguring, which reads it.
                SQLiteDBPath = dbPath;
                SQLitePCL.Batteries.Init();
                // Any failure here is swallowed, so a bad path or a missing native library shows
                // up later, on the first query.
                Database.EnsureCreated();
            }
            catch (Exception)
            {
            }
        }

        protected override void OnConfiguring(DbContextOptionsBuilder optionsBuilder)
        {
            try
            {
                // Failures are swallowed here as well, leaving the context unconfigured, so the
                // problem surfaces when the database is used.
                optionsBuilder.UseSqlite($"Data Source={SQLiteDBPath}");
            }
            catch (Exception)
            {
            }
        }
    }
}
