/*
 * A TareaProgramada mirrors one row of the Tareas table and runs its command line as a child
 * process. Start registers a durable Quartz job for the code, plus one cron trigger for each
 * '|'-separated pattern. When a trigger fires, Quartz builds a new instance, which finds the
 * organizer's current object for the code (AlterEgo) and runs Execute on a new thread. Execute
 * skips the run if any CancelarPor task is running, waits on the shared event while any EsperarPor
 * task runs, then starts the process and waits for it to exit. It writes attempt time, last-run
 * time and running state back to the table.
 */
using Quartz;
using System;
using System.Threading;
using System.Data.SqlClient;

using System.Diagnostics;

namespace DorveTix
{
    /// <summary>
    /// DisallowConcurrentExecution applies only to Execute(context) calls for the same job key, and
    /// those return as soon as their thread starts, so it does not limit the processes themselves.
    /// </summary>
    [DisallowConcurrentExecution, PersistJobDataAfterExecution]
    public class TareaProgramada : IJob
    {
        public const string CODIGO = "codigo";

        /// <summary>
        /// Itself for objects built from rows; for instances Quartz creates, the organizer's stored
        /// object with the same code, so running state and settings are read from that object.
        /// </summary>
        private TareaProgramada AlterEgo;
        /// <summary>
        /// Volatile because process threads write it while other threads read it through IsRunning.
        /// </summary>
        private volatile Boolean Running;

        public int Codigo { get; set; }
        public String Comando { get; set; }
        public Boolean Programada { get; set; }
        public String PatronPlanificacion { get; set; }
        public String CancelarPor { get; set; }
        public String EsperarPor { get; set; }
        public Boolean EjecucionInmediata { get; set; }


        /// <summary>
        /// Quartz needs this to create the job; AlterEgo stays null until Execute(context) sets it.
        /// </summary>
        public TareaProgramada() {}

        public TareaProgramada(int codigo, String comando, Boolean programada, string patronPlanificacion, string cancelarPor, string esperarPor, Boolean ejecucionInmediata)
        {
            AlterEgo = this;
            Codigo = codigo;
            Comando = comando;
            Programada = programada;
            PatronPlanificacion = patronPlanificacion;
            CancelarPor = cancelarPor;
            EsperarPor = esperarPor;
            EjecucionInmediata = ejecucionInmediata;

            // This also writes En_Ejecucion = 0 for the row, and since Update constructs an object
            // for every row on each reload, every reload resets that column.
            SetEnEjecucion(false);
        }

        public void Execute()
        {
            if (AlterEgo.Comando != null)
            {
                // The attempt time is written before the cancel check, so cancelled runs still
                // update Ultimo_Intento.
                SetUltimoIntento(DateTime.Now);

                if (DorveTix.GetOrganizadorTareas().IsRunningAny(ToIntArray(AlterEgo.CancelarPor)))
                    return;

                // The condition is checked again after each wake-up because every finishing task
                // sets the same shared event.
                while (DorveTix.GetOrganizadorTareas().IsRunningAny(ToIntArray(AlterEgo.EsperarPor)))
                {
                    DorveTix.GetOrganizadorTareas().GetSynchroEvent().WaitOne();
                }

                Process proc = new Process();
                try
                {
                    // The command is split at its first space, so "backup.exe /full /q" gives
                    // FileName "backup.exe" and Arguments "/full /q".
                    int pos = AlterEgo.Comando.Trim().IndexOf(" ");
                    if (pos < 0)
                    {
                        proc.StartInfo.FileName = AlterEgo.Comando.Trim();
                    }
                    else
                    {
                        proc.StartInfo.FileName = AlterEgo.Comando.Substring(0, pos).Trim();
                        proc.StartInfo.Arguments = AlterEgo.Comando.Substring(pos).Trim();
                    }

                    // Disabling the shell starts the executable directly, and CreateNoWindow only
                    // takes effect when the shell is disabled.
                    proc.StartInfo.UseShellExecute = false;
                    proc.StartInfo.CreateNoWindow = true;
                    
                    proc.Start();
                    // Running is set only after Start succeeds; if Start throws, the catch only
                    // logs the error and the state stays false.
                    SetEnEjecucion(true);
                    SetUltimaEjecucion(DateTime.Now);

                    proc.WaitForExit();  
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.StackTrace);
                }
                // Reached after both success and failure, so the running state is cleared and
                // waiting tasks are woken either way.
                SetEnEjecucion(false);
                // Se ha terminado de ejecutar el proceso
                DorveTix.GetOrganizadorTareas().GetSynchroEvent().Set();
            }
        }

        public virtual void Execute(IJobExecutionContext context)
        {
            JobDataMap data = context.JobDetail.JobDataMap;
            // The code comes from the job data that Start stored under CODIGO.
            Codigo = data.GetInt(CODIGO);

            // Null if the code was removed from the organizer since scheduling: such a firing
            // runs nothing.
            AlterEgo = DorveTix.GetOrganizadorTareas().GetTarea(Codigo);
            if (AlterEgo == null)
                return;

            // Delego el acceso a llamar a acceso a procesos
            // ya que, no termina la ejecución hasta que finaliza el
            // proceso que inicia.
            Thread tReal = new Thread(Execute);
            tReal.Start();
        }
        

        public void Start()
        {
          
            // Nothing is scheduled unless the row is marked Programada and has a pattern; for
            // example "0 3 * * *|30 12 * * 1" yields trigger0 and trigger1.
            if (Programada && PatronPlanificacion != null)
            {
                string group = "AlrivanCRON";

                // 1. Nuestra tarea
                //  - Implementación + identificativo (parámetro)
                IJobDetail job = JobBuilder.Create<TareaProgramada>().WithIdentity("job" + Codigo, group)
                .StoreDurably().Build();

                // Config params of the job
                job.JobDataMap.Put(CODIGO, Codigo);

                // 2. El planificador
                //  - Añadimos la tarea al planificador
                IScheduler sched = DorveTix.GetOrganizadorTareas().GetScheduler();
                // AddJob with no trigger requires a durable job, hence StoreDurably; true replaces
                // a job already stored under the same key.
                sched.AddJob(job, true);

                // 3. El activador
                //  - "Cuando" se quiere que inicie la tarea
                string[] patrones = PatronPlanificacion.Split('|');
                ITrigger trigger;
                for(int i = 0; i < patrones.Length; i++)
                {
                    // Trigger names only need to be unique within the group "job" + Codigo, and
                    // ForJob binds each trigger to the job added above.
                    trigger = TriggerBuilder.Create().WithIdentity("trigger" + i, "job" + Codigo).ForJob("job" + Codigo, group).WithCronSchedule(ToQuartzCronExpression(patrones[i])).Build();
                    sched.ScheduleJob(trigger);
                }
            }
        }

        public void Stop()
        {
            IScheduler sched = DorveTix.GetOrganizadorTareas().GetScheduler();

            // Para el trigger y elimina el Job
            sched.DeleteJob(new JobKey("job" + Codigo, "AlrivanCRON"));
        }

        /*
         *  Propagación referida a tareas.
         */
        public Boolean IsRunning()
        {
            return AlterEgo.Running;
        }

        private String ToQuartzCronExpression(String unixCronExpression)
        {
            string upper = unixCronExpression.ToUpper();
            // Expects a Unix-style pattern with at least five space-separated fields (minute,
            // hour, day of month, month, day of week); fewer fields throw an
            // IndexOutOfRangeException.
            String[] elements = upper.Split(' ');

            // Día de la semana
            elements[4] = elements[4].Replace("7","0").Replace("6", "7").Replace("5", "6").Replace("4", "5").Replace("3", "4").Replace("2", "3").Replace("1", "2").Replace("0", "1");

            // Quartz requires exactly one day field to be "?"; when a weekday is given, any
            // day-of-month value is discarded.
            if (elements[4].Equals("*"))
                elements[4] = "?";
            else
                elements[2] = "?";

            string cronExpression = "0 " + elements[0] + " " + elements[1] + " " + elements[2] + " " + elements[3] + " " + elements[4];
            cronExpression = cronExpression.Replace("*/", "0/");

            return cronExpression;
        }

        // Similar a la tarea anterior, de ser iguales tendrían igual comportamiento para el grupo/cola, por lo tanto podrían ser usadas daba igual una que otra.
        //  - Por ejemplo, dos que al ejecutar cancelen por ella misma asegura que sean la misma tarea, mejor reutilizarla.
        public bool IsEquivalent(TareaProgramada tarea)
        {
            // Compares the five fields with case-sensitive string equality, treating two nulls as
            // equal.
            if (Comando != null ? Comando.Equals(tarea.Comando) : tarea.Comando == null)
                if (Programada == tarea.Programada)
                    if (PatronPlanificacion != null ? PatronPlanificacion.Equals(tarea.PatronPlanificacion) : tarea.PatronPlanificacion == null)
                        if (CancelarPor != null ? CancelarPor.Equals(tarea.CancelarPor) : tarea.CancelarPor == null)
                            if (EsperarPor != null ? EsperarPor.Equals(tarea.EsperarPor) : tarea.EsperarPor == null)
                                return true;
            return false;
        }

        /// <summary>
        /// Parsea una cadena (formato: 1,5,6,0)
        /// </summary>
        /// <param name="str">Cadena que contiene los identificadores de Tareas a Parsear en enteros.</param>
        /// <returns>El valor resultado de Parsear la cadena.</returns>
        private static int[] ToIntArray(String str)
        {
            // Null input returns null, and so does any piece that is not an integer; an empty
            // column splits into one empty piece and also gives null.
            int[] Resultado = null;

            if (str != null)
            {
                String[] Temp = str.Split(',');

                Resultado = new int[Temp.Length];
                for (int i = 0; i < Temp.Length; i++)
                {
                    if (!int.TryParse(Temp[i], out Resultado[i]))
                    {
                        return null;
                    }
                }
            }

            return Resultado;
        }

        public void SetEnEjecucion(Boolean enEjecucion)
        {
            // The flag is written on AlterEgo so that the organizer's stored object sees the
            // change, even when a Quartz-created instance is the one running.
            AlterEgo.Running = enEjecucion;
            UpdateDB("En_Ejecucion", enEjecucion ? "1" : "0");
        }

        public void SetUltimaEjecucion(DateTime ultimaEjecucion)
        {
            UpdateDB("Ultima_Ejecucion", ultimaEjecucion);
        }

        public void SetUltimoIntento(DateTime ultimoIntento)
        {
            UpdateDB("Ultimo_Intento", ultimoIntento);
        }

        private void UpdateDB(String column, string value)
        {
            try
            {
                using (SqlConnection Conexion = new SqlConnection(DorveTix.GetConnectionString()))
                {
                    Conexion.Open();

                    // The column name is spliced into the SQL, but it comes only from the three
                    // setters above; the value and the code are sent as parameters.
                    using (SqlCommand Comando = new SqlCommand("UPDATE Tareas SET " + column + " = @valor WHERE Codigo = @codigo", Conexion))
                    {
                        Comando.Parameters.AddWithValue("@valor", value);
                        Comando.Parameters.AddWithValue("@codigo", Codigo);
                        Comando.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.StackTrace);
            }
        }

        private void UpdateDB(String column, DateTime date)
        {
            // The date is sent as text ordered year, day, month, then a 24-hour time, and the
            // database parses that string according to its own date settings.
            UpdateDB(column, string.Format("{0:yyyy/dd/MM HH:mm:ss}", date));
        }

    }

}
