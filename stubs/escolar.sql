-- Stand-in for the school's SQL Server database, which can't be had here: a PostgreSQL database
-- with the tables the project's SQL names, two helpers that let its T-SQL run unchanged, the stored
-- procedures it calls (as functions that return tables) and a small seed of made-up data.
-- Loading it again drops everything first.
DROP SCHEMA IF EXISTS public CASCADE;
CREATE SCHEMA public;

-- T-SQL helpers: GETDATE() and + on text.
CREATE FUNCTION getdate() RETURNS timestamp LANGUAGE sql AS $$ SELECT localtimestamp $$;
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

-- Tables ----------------------------------------------------------------------------------------
CREATE TABLE Carreras (
    clave_carrera integer PRIMARY KEY,
    nombre varchar(100) NOT NULL,
    clave_grado char(1) NOT NULL
);

CREATE TABLE PlanesEstudios (
    clave_carrera integer NOT NULL REFERENCES Carreras,
    clave_plan_estudios smallint NOT NULL,
    area_especializacion smallint NOT NULL DEFAULT 0,
    clave_tipo_periodo smallint NOT NULL,
    plan_vigente integer NOT NULL,
    PRIMARY KEY (clave_carrera, clave_plan_estudios, area_especializacion)
);

CREATE TABLE Alumnos (
    clave_unica bigint PRIMARY KEY,
    nombre varchar(60) NOT NULL,
    apellido_paterno varchar(60) NOT NULL,
    apellido_materno varchar(60) NOT NULL,
    sexo char(1) NOT NULL,
    fotografia bytea
);

CREATE TABLE AlumnosCarreras (
    clave_unica bigint NOT NULL REFERENCES Alumnos,
    clave_carrera integer NOT NULL,
    clave_plan_estudios smallint NOT NULL,
    clave_area_especializacion smallint NOT NULL DEFAULT 0,
    generacion smallint NOT NULL,
    activo integer NOT NULL,
    tipo_ingreso smallint NOT NULL DEFAULT 1
);

-- Periods of each period type, in their order within a cycle.
CREATE TABLE DetallesPeriodos (
    periodo varchar(5) PRIMARY KEY,
    clave_tipo_periodo smallint NOT NULL,
    orden smallint NOT NULL
);

CREATE TABLE CiclosEscolares (
    clave_ciclo_escolar varchar(10) NOT NULL,
    periodo varchar(5) NOT NULL REFERENCES DetallesPeriodos,
    fecha_inicio date NOT NULL,
    fecha_termino date NOT NULL,
    PRIMARY KEY (clave_ciclo_escolar, periodo)
);

CREATE TABLE AlumnosInscripciones (
    clave_unica bigint NOT NULL REFERENCES Alumnos,
    clave_ciclo_escolar varchar(10) NOT NULL,
    periodo varchar(5) NOT NULL
);

CREATE TABLE AlumnosPre_Inscripciones (
    clave_unica bigint NOT NULL REFERENCES Alumnos,
    clave_ciclo_escolar varchar(10) NOT NULL,
    periodo varchar(5) NOT NULL
);

CREATE TABLE Profesores (
    rpe_profesor integer PRIMARY KEY,
    abreviatura varchar(10) NOT NULL,
    nombre varchar(60) NOT NULL,
    apellido_paterno varchar(60) NOT NULL,
    apellido_materno varchar(60) NOT NULL
);

-- A post of the faculty (clave_entidad); clave_carrera is NULL for a faculty-wide post.
CREATE TABLE AutoridadesCargos (
    id_autoridad_cargo integer PRIMARY KEY,
    nombre_autoridad_cargo varchar(100) NOT NULL,
    clave_entidad varchar(10) NOT NULL,
    clave_carrera integer
);

CREATE TABLE AutoridadesXCargos (
    id_autoridad_cargo integer NOT NULL REFERENCES AutoridadesCargos,
    rpe_profesor integer NOT NULL REFERENCES Profesores,
    fecha_inicio date NOT NULL,
    fecha_termino date NOT NULL,
    autoriza_permisos integer NOT NULL
);

CREATE TABLE Facultad (
    clave_entidad varchar(10) PRIMARY KEY,
    nombre varchar(100) NOT NULL
);

CREATE TABLE Materias (
    clave_materia integer PRIMARY KEY,
    nombre varchar(100) NOT NULL
);

-- The subjects of each plan.
CREATE TABLE MateriasPlanes (
    clave_carrera integer NOT NULL,
    clave_plan_estudios smallint NOT NULL,
    clave_materia integer NOT NULL REFERENCES Materias,
    nivel smallint NOT NULL,
    PRIMARY KEY (clave_carrera, clave_plan_estudios, clave_materia)
);

-- A subject of one plan and the subject of another plan it is equivalent to.
CREATE TABLE Equivalencias (
    clave_carrera integer NOT NULL,
    clave_plan_estudios smallint NOT NULL,
    clave_materia integer NOT NULL,
    clave_carrera_nueva integer NOT NULL,
    clave_plan_estudios_nuevo smallint NOT NULL,
    clave_materia_nueva integer NOT NULL
);

CREATE TABLE TiposExamen (
    clave_tipo_examen smallint PRIMARY KEY,
    nombre varchar(40) NOT NULL
);

-- One row per attempt at a subject.
CREATE TABLE Kardex (
    clave_unica bigint NOT NULL REFERENCES Alumnos,
    clave_carrera integer NOT NULL,
    clave_plan_estudios smallint NOT NULL,
    clave_materia integer NOT NULL REFERENCES Materias,
    clave_ciclo_escolar varchar(10) NOT NULL,
    periodo varchar(5) NOT NULL,
    clave_grupo varchar(10),
    clave_tipo_examen smallint NOT NULL REFERENCES TiposExamen,
    numero_oportunidad smallint NOT NULL,
    calificacion varchar(5) NOT NULL,
    rpe_profesor integer,
    fecha_acta date,
    fecha_entrega_calificaciones date,
    numero_acta bigint,
    estado_materia varchar(5),
    numero_asistencias smallint,
    id_tipo_modalidad smallint,
    mesregularizacion smallint,
    id_modalidad_sd smallint,
    clave_tipo_autorizacion smallint,
    tipo_registro_kardex smallint
);

-- The subjects of a saved change request, until the change is applied (procesado 1).
CREATE TABLE Cambios_Carrera_Plan_x_Procesar (
    clave_unica bigint NOT NULL,
    clave_materia integer NOT NULL,
    clave_ciclo_escolar varchar(10) NOT NULL,
    periodo varchar(5) NOT NULL,
    clave_materia_revalidada integer NOT NULL,
    calificacion varchar(5),
    clave_tipo_cambio smallint NOT NULL,
    clave_plan_estudios_nuevo smallint NOT NULL,
    clave_carrera_nueva integer NOT NULL,
    procesado smallint NOT NULL,
    generacion smallint NOT NULL,
    rpe_profesor_autoriza integer,
    nivel smallint,
    calificacion_original varchar(5),
    fecha_proceso timestamp,
    fecha_acta timestamp,
    fecha_entrega_calificaciones timestamp,
    rpe_autoriza bigint NOT NULL,
    clave_tipo_examen smallint NOT NULL,
    numero_oportunidad smallint NOT NULL,
    clave_grupo varchar(10),
    rpe_profesor integer,
    numero_acta bigint,
    estado_materia varchar(5),
    numero_asistencias smallint,
    modifico varchar(60),
    id_tipo_modalidad smallint,
    mesregularizacion smallint,
    id_modalidad_sd smallint,
    clave_tipo_autorizacion smallint,
    tipo_registro_kardex smallint
);

-- Stored procedures -----------------------------------------------------------------------------
-- Parameters that share a column's name are read by position ($1, $2, ...).

-- Staff whose current post lets them authorize: faculty-wide posts and the posts of the career.
CREATE FUNCTION Regresa_Profesores_Autorizan2(tipoGrupo text, carrera text)
RETURNS TABLE (rpe bigint, profesor text, cargo text, clave_carrera integer) LANGUAGE sql AS $$
    SELECT P.rpe_profesor, P.abreviatura || ' ' || P.nombre || ' ' || P.apellido_paterno || ' ' || P.apellido_materno,
           A.nombre_autoridad_cargo, A.clave_carrera
    FROM AutoridadesCargos A
    INNER JOIN AutoridadesXCargos B ON B.id_autoridad_cargo = A.id_autoridad_cargo
    INNER JOIN Profesores P ON P.rpe_profesor = B.rpe_profesor
    WHERE B.autoriza_permisos = 1
      AND current_date BETWEEN B.fecha_inicio AND B.fecha_termino
      AND (A.clave_carrera IS NULL OR A.clave_carrera::text = $2)
    ORDER BY A.clave_carrera NULLS FIRST, P.rpe_profesor
$$;

-- One row per unprocessed request the student has saved.
CREATE FUNCTION Regresa_Datos_Cambio_Carrera2(clave_unica bigint)
RETURNS TABLE (clave_carrera integer, nombre_carrera varchar, clave_plan_estudios smallint, generacion smallint,
               clave_tipo_cambio smallint, rpe_autoriza bigint, clave_tipo_periodo smallint, guardado boolean) LANGUAGE sql AS $$
    SELECT DISTINCT X.clave_carrera_nueva, C.nombre, X.clave_plan_estudios_nuevo, X.generacion, X.clave_tipo_cambio,
           X.rpe_autoriza, PE.clave_tipo_periodo, true
    FROM Cambios_Carrera_Plan_x_Procesar X
    INNER JOIN Carreras C ON C.clave_carrera = X.clave_carrera_nueva
    INNER JOIN PlanesEstudios PE ON PE.clave_carrera = X.clave_carrera_nueva AND PE.clave_plan_estudios = X.clave_plan_estudios_nuevo
    WHERE X.clave_unica = $1 AND X.procesado = 0
$$;

-- Deletes the student's rows of one change type; one row with the count.
CREATE FUNCTION Elimina_Cambios_Carrera_Plan_x_Procesar2(clave_unica bigint, clave_tipo_cambio smallint, procesado smallint)
RETURNS TABLE (eliminados integer) LANGUAGE sql AS $$
    WITH eliminados AS (
        DELETE FROM Cambios_Carrera_Plan_x_Procesar X
        WHERE X.clave_unica = $1 AND X.clave_tipo_cambio = $2 AND X.procesado = $3
        RETURNING 1
    )
    SELECT count(*)::integer FROM eliminados
$$;

-- Without a pending change: every kardex record of the student in the current career and plan.
-- With one: the rows saved for the request, with their kardex data and revalidated subject.
CREATE FUNCTION sp_MateriasCambioCarreraPlan(cve_unica bigint, carrera integer, plan smallint, area_especializacion smallint,
                                             generacion smallint, carrera_nueva integer, plan_nuevo smallint, cambio_pendiente boolean)
RETURNS TABLE (clave_materia integer, nombre varchar, nivel smallint, clave_materia_revalidada integer, nombre_revalidada varchar,
               nivel_revalidada smallint, calificacion varchar, clave_ciclo_escolar varchar, periodo varchar, clave_grupo varchar,
               clave_tipo_examen smallint, nombre_tipo_examen varchar, rpe_profesor integer, fecha_acta date,
               fecha_entrega_calificaciones date, numero_oportunidad smallint, estado_materia varchar, mesregularizacion smallint,
               numero_acta bigint, id_modalidad_sd smallint, clave_tipo_autorizacion smallint, tipo_registro_kardex smallint,
               numero_asistencias smallint, id_tipo_modalidad smallint) LANGUAGE sql AS $$
    SELECT K.clave_materia, M.nombre, MP.nivel, X.clave_materia_revalidada, MR.nombre, MPR.nivel,
           K.calificacion, K.clave_ciclo_escolar, K.periodo, K.clave_grupo, K.clave_tipo_examen, T.nombre, K.rpe_profesor,
           K.fecha_acta, K.fecha_entrega_calificaciones, K.numero_oportunidad, K.estado_materia, K.mesregularizacion,
           K.numero_acta, K.id_modalidad_sd, K.clave_tipo_autorizacion, K.tipo_registro_kardex, K.numero_asistencias,
           K.id_tipo_modalidad
    FROM Kardex K
    INNER JOIN Materias M ON M.clave_materia = K.clave_materia
    INNER JOIN TiposExamen T ON T.clave_tipo_examen = K.clave_tipo_examen
    LEFT JOIN MateriasPlanes MP ON MP.clave_carrera = K.clave_carrera AND MP.clave_plan_estudios = K.clave_plan_estudios
                               AND MP.clave_materia = K.clave_materia
    LEFT JOIN Cambios_Carrera_Plan_x_Procesar X ON $8 AND X.procesado = 0 AND X.clave_unica = K.clave_unica
                               AND X.clave_carrera_nueva = $6 AND X.clave_plan_estudios_nuevo = $7
                               AND X.clave_materia = K.clave_materia AND X.clave_ciclo_escolar = K.clave_ciclo_escolar
                               AND X.periodo = K.periodo AND X.clave_tipo_examen = K.clave_tipo_examen
                               AND X.numero_oportunidad = K.numero_oportunidad
    LEFT JOIN Materias MR ON MR.clave_materia = X.clave_materia_revalidada
    LEFT JOIN MateriasPlanes MPR ON MPR.clave_carrera = $6 AND MPR.clave_plan_estudios = $7
                                AND MPR.clave_materia = X.clave_materia_revalidada
    WHERE K.clave_unica = $1 AND K.clave_carrera = $2 AND K.clave_plan_estudios = $3
      AND (NOT $8 OR X.clave_unica IS NOT NULL)
    ORDER BY MP.nivel, K.clave_materia, K.clave_ciclo_escolar, K.periodo, K.numero_oportunidad
$$;

-- Every subject of the new plan, with the subject of the current plan it is equivalent to (-1 when none).
CREATE FUNCTION Regresa_Plan_estudio_Revalidado(carrera integer, plan smallint, area_especializacion smallint,
                                                carrera_nueva integer, plan_nuevo smallint)
RETURNS TABLE (clave_materia_nueva integer, nombre_materia_nueva varchar, nivel_materia_nueva smallint,
               clave_materia_original integer) LANGUAGE sql AS $$
    SELECT MP.clave_materia, M.nombre, MP.nivel,
           COALESCE((SELECT min(E.clave_materia) FROM Equivalencias E
                     WHERE E.clave_carrera = $1 AND E.clave_plan_estudios = $2
                       AND E.clave_carrera_nueva = $4 AND E.clave_plan_estudios_nuevo = $5
                       AND E.clave_materia_nueva = MP.clave_materia), -1)
    FROM MateriasPlanes MP
    INNER JOIN Materias M ON M.clave_materia = MP.clave_materia
    WHERE MP.clave_carrera = $4 AND MP.clave_plan_estudios = $5
    ORDER BY MP.nivel, MP.clave_materia
$$;

-- Applies the change: the active career row is closed, an active row for the new career and plan
-- opens, the revalidated subjects enter the kardex of the new plan with the original grade and the
-- request's rows become processed. One row: 1 when done, 0 when the student has no such active row.
CREATE FUNCTION Actualiza_Cambios_Carrera_Plan2(clave_unica bigint, carrera integer, plan smallint, carrera_nueva integer,
                                                plan_nuevo smallint, generacion smallint, tipo_ingreso smallint)
RETURNS TABLE (resultado integer) LANGUAGE plpgsql AS $$
#variable_conflict use_column
DECLARE
    cerradas integer;
BEGIN
    UPDATE AlumnosCarreras SET activo = 0
    WHERE clave_unica = $1 AND clave_carrera = $2 AND clave_plan_estudios = $3 AND activo = 1;
    GET DIAGNOSTICS cerradas = ROW_COUNT;
    IF cerradas = 0 THEN
        RETURN QUERY SELECT 0;
        RETURN;
    END IF;

    INSERT INTO AlumnosCarreras (clave_unica, clave_carrera, clave_plan_estudios, clave_area_especializacion, generacion, activo, tipo_ingreso)
    SELECT $1, $4, $5, min(PE.area_especializacion), $6, 1, $7
    FROM PlanesEstudios PE WHERE PE.clave_carrera = $4 AND PE.clave_plan_estudios = $5;

    INSERT INTO Kardex (clave_unica, clave_carrera, clave_plan_estudios, clave_materia, clave_ciclo_escolar, periodo, clave_grupo,
                        clave_tipo_examen, numero_oportunidad, calificacion, rpe_profesor, fecha_acta, fecha_entrega_calificaciones,
                        numero_acta, estado_materia, numero_asistencias, id_tipo_modalidad, mesregularizacion, id_modalidad_sd,
                        clave_tipo_autorizacion, tipo_registro_kardex)
    SELECT X.clave_unica, $4, $5, X.clave_materia_revalidada, X.clave_ciclo_escolar, X.periodo, X.clave_grupo,
           X.clave_tipo_examen, X.numero_oportunidad, X.calificacion_original, X.rpe_profesor, X.fecha_acta,
           X.fecha_entrega_calificaciones, X.numero_acta, X.estado_materia, X.numero_asistencias, X.id_tipo_modalidad,
           X.mesregularizacion, X.id_modalidad_sd, X.clave_tipo_autorizacion, X.tipo_registro_kardex
    FROM Cambios_Carrera_Plan_x_Procesar X
    WHERE X.clave_unica = $1 AND X.procesado = 0 AND X.clave_carrera_nueva = $4 AND X.clave_plan_estudios_nuevo = $5
      AND X.clave_materia_revalidada > 0;

    UPDATE Cambios_Carrera_Plan_x_Procesar SET procesado = 1
    WHERE clave_unica = $1 AND procesado = 0 AND clave_carrera_nueva = $4 AND clave_plan_estudios_nuevo = $5;

    RETURN QUERY SELECT 1;
END
$$;

-- Seed of made-up data --------------------------------------------------------------------------
INSERT INTO Carreras VALUES
    (101, 'INGENIERÍA CIVIL', 'L'),
    (102, 'INGENIERÍA EN COMPUTACIÓN', 'L'),
    (103, 'INGENIERÍA MECÁNICA', 'L');

-- Period type 1: semesters, "1" from January to June and "2" from July to December.
INSERT INTO PlanesEstudios VALUES
    (101, 2006, 0, 1, 1), (101, 2013, 0, 1, 1),
    (102, 2006, 0, 1, 1), (102, 2013, 0, 1, 1),
    (103, 2006, 0, 1, 1), (103, 2013, 0, 1, 1);

INSERT INTO DetallesPeriodos VALUES ('1', 1, 1), ('2', 1, 2);

-- Terms around today's date: every semester from four years ago to next year.
INSERT INTO CiclosEscolares
SELECT anio::text, semestre::text, make_date(anio, semestre * 6 - 5, 1), (make_date(anio, semestre * 6 - 5, 1) + interval '6 months - 1 day')::date
FROM generate_series(extract(year FROM current_date)::integer - 4, extract(year FROM current_date)::integer + 1) AS anio,
     generate_series(1, 2) AS semestre;

INSERT INTO Materias VALUES
    (1001, 'CÁLCULO I'), (1002, 'ÁLGEBRA'), (1003, 'FÍSICA I'), (1004, 'ESTÁTICA'), (1005, 'TOPOGRAFÍA'),
    (1101, 'CÁLCULO DIFERENCIAL'), (1102, 'ÁLGEBRA LINEAL'), (1103, 'FÍSICA'), (1104, 'DIBUJO'),
    (2002, 'PROGRAMACIÓN I'), (2003, 'MATEMÁTICAS DISCRETAS'), (2004, 'ESTRUCTURAS DE DATOS'),
    (2101, 'PROGRAMACIÓN'), (2102, 'LÓGICA'),
    (3003, 'DIBUJO MECÁNICO'), (3101, 'MECÁNICA BÁSICA');

INSERT INTO MateriasPlanes VALUES
    (101, 2006, 1101, 1), (101, 2006, 1102, 1), (101, 2006, 1103, 1), (101, 2006, 1104, 2),
    (101, 2013, 1001, 1), (101, 2013, 1002, 1), (101, 2013, 1003, 1), (101, 2013, 1004, 2), (101, 2013, 1005, 2),
    (102, 2006, 2101, 1), (102, 2006, 2102, 1), (102, 2006, 1101, 1),
    (102, 2013, 1001, 1), (102, 2013, 1002, 1), (102, 2013, 2002, 1), (102, 2013, 2003, 1), (102, 2013, 2004, 2),
    (103, 2006, 3101, 1), (103, 2006, 1101, 1),
    (103, 2013, 1001, 1), (103, 2013, 1003, 1), (103, 2013, 3003, 1);

INSERT INTO Equivalencias VALUES
    (101, 2006, 1101, 101, 2013, 1001), (101, 2006, 1102, 101, 2013, 1002), (101, 2006, 1103, 101, 2013, 1003),
    (101, 2013, 1001, 102, 2013, 1001), (101, 2013, 1002, 102, 2013, 1002),
    (101, 2013, 1001, 103, 2013, 1001), (101, 2013, 1003, 103, 2013, 1003),
    (102, 2013, 1001, 101, 2013, 1001), (102, 2013, 1002, 101, 2013, 1002);

INSERT INTO TiposExamen VALUES (1, 'ORDINARIO'), (2, 'EXTRAORDINARIO'), (3, 'TÍTULO'), (4, 'REGULARIZACIÓN');

INSERT INTO Alumnos (clave_unica, nombre, apellido_paterno, apellido_materno, sexo, fotografia)
SELECT clave, nombre, paterno, materno, sexo,
       decode('iVBORw0KGgoAAAANSUhEUgAAAFoAAABuCAIAAAAoIZPuAAAAmElEQVR42u3QMQEAAAwCIPt3tIvvGuyBCKQcUaBDhw4dOnTo0KFDhw4dOnTo0KFDhw506NChQ4cOHTp06NChQ4cOHTp06NChAx06dOjQoUOHDh06dOjQoUOHDh06dOhAhw4dOnTo0KFDhw4dOnTo0KFDhw4dOtChQ4cOHTp06NChQ4cOHTp06NChQ4cOdOjQoUOHDh06dPwaReMtUTvoddYAAAAASUVORK5CYII=', 'base64')
FROM (VALUES
    (100001, 'ANA', 'LÓPEZ', 'PÉREZ', 'F'),         -- career change
    (100002, 'BRUNO', 'GARCÍA', 'RUIZ', 'M'),       -- plan change
    (100003, 'CARLA', 'MARTÍNEZ', 'SOTO', 'F'),     -- enrolled in the current term
    (100004, 'DIEGO', 'HERNÁNDEZ', 'VEGA', 'M'),    -- two active plans
    (100005, 'ELENA', 'TORRES', 'RÍOS', 'F'),       -- plan change
    (100006, 'FABIÁN', 'RAMÍREZ', 'CRUZ', 'M'),     -- career change
    (100007, 'GABRIELA', 'FLORES', 'LUNA', 'F'),    -- career change
    (100008, 'HUGO', 'MORALES', 'DÍAZ', 'M'),       -- career change
    (100009, 'IRENE', 'JIMÉNEZ', 'MORA', 'F'),      -- saved request with a double revalidation
    (100010, 'JULIO', 'SÁNCHEZ', 'REYES', 'M')      -- career change
) AS A (clave, nombre, paterno, materno, sexo);

INSERT INTO AlumnosCarreras (clave_unica, clave_carrera, clave_plan_estudios, generacion, activo) VALUES
    (100001, 101, 2013, 2022, 1), (100002, 101, 2006, 2019, 1), (100003, 102, 2013, 2022, 1),
    (100004, 101, 2013, 2021, 1), (100004, 103, 2013, 2021, 1), (100005, 101, 2006, 2019, 1),
    (100006, 101, 2013, 2022, 1), (100007, 101, 2013, 2022, 1), (100008, 101, 2013, 2022, 1),
    (100009, 101, 2013, 2022, 1), (100010, 101, 2013, 2022, 1);

-- Kardex: every student took the first-level subjects of their plan three terms ago and the
-- second-level ones two terms ago. In plan 2013 of career 101, FÍSICA I is failed and passed in an extraordinario,
-- ESTÁTICA is failed, and the ÁLGEBRA record has no acta number.
INSERT INTO Kardex
SELECT AC.clave_unica, AC.clave_carrera, AC.clave_plan_estudios, R.clave_materia, CE.clave_ciclo_escolar, CE.periodo, 'G1',
       R.tipo_examen, R.oportunidad, R.calificacion, 5101, CE.fecha_termino, CE.fecha_termino + 3,
       CASE WHEN R.clave_materia = 1002 THEN NULL ELSE 70000 + R.clave_materia END,
       CASE WHEN R.calificacion::integer >= 6 THEN 'A' ELSE 'R' END, 30, 1, 0, 1, 0, 1
FROM AlumnosCarreras AC
INNER JOIN (VALUES
    (101, 2013, 1001, 1, 1, '9', 3), (101, 2013, 1002, 1, 1, '8', 3), (101, 2013, 1003, 1, 1, '4', 3),
    (101, 2013, 1003, 2, 2, '7', 3), (101, 2013, 1004, 1, 1, '5', 2), (101, 2013, 1005, 1, 1, '10', 2),
    (101, 2006, 1101, 1, 1, '8', 3), (101, 2006, 1102, 1, 1, '6', 3), (101, 2006, 1103, 1, 1, '9', 3),
    (101, 2006, 1104, 1, 1, '3', 2),
    (102, 2013, 1001, 1, 1, '7', 3), (102, 2013, 2002, 1, 1, '9', 3)
) AS R (clave_carrera, clave_plan_estudios, clave_materia, tipo_examen, oportunidad, calificacion, terminos_atras)
    ON R.clave_carrera = AC.clave_carrera AND R.clave_plan_estudios = AC.clave_plan_estudios
INNER JOIN CiclosEscolares CE ON CE.fecha_inicio <= (current_date - (R.terminos_atras * interval '6 months'))
                             AND CE.fecha_termino >= (current_date - (R.terminos_atras * interval '6 months'))
WHERE AC.activo = 1;

-- Enrolments: everyone was enrolled three terms ago; CARLA is enrolled in the current term.
INSERT INTO AlumnosInscripciones
SELECT A.clave_unica, CE.clave_ciclo_escolar, CE.periodo
FROM Alumnos A
INNER JOIN CiclosEscolares CE ON current_date - (CASE WHEN A.clave_unica = 100003 THEN 0 ELSE 3 END * interval '6 months')
                                 BETWEEN CE.fecha_inicio AND CE.fecha_termino;

INSERT INTO Profesores VALUES
    (5001, 'ING.', 'LAURA', 'CASTRO', 'NAVA'),
    (5002, 'M.C.', 'JORGE', 'SALAS', 'ORTIZ'),
    (5003, 'ING.', 'MARIO', 'PEÑA', 'ROJAS'),
    (5009, 'LIC.', 'SOFÍA', 'MEDINA', 'LARA'),
    (5101, 'DR.', 'RAÚL', 'VARGAS', 'SOLÍS');

INSERT INTO AutoridadesCargos VALUES
    (9, 'SECRETARIO ESCOLAR', '15', NULL),
    (101, 'COORDINADOR DE INGENIERÍA CIVIL', '15', 101),
    (102, 'COORDINADOR DE INGENIERÍA EN COMPUTACIÓN', '15', 102),
    (103, 'COORDINADOR DE INGENIERÍA MECÁNICA', '15', 103);

INSERT INTO AutoridadesXCargos VALUES
    (9, 5009, current_date - 365, current_date + 365, 1),
    (101, 5001, current_date - 365, current_date + 365, 1),
    (102, 5002, current_date - 365, current_date + 365, 1),
    (103, 5003, current_date - 365, current_date + 365, 1),
    (102, 5101, current_date - 2000, current_date - 366, 1);

INSERT INTO Facultad VALUES ('15', 'Facultad de Ingeniería');

-- IRENE's saved career change to 102, plan 2013, where both attempts at FÍSICA I are revalidated by
-- different subjects.
INSERT INTO Cambios_Carrera_Plan_x_Procesar
SELECT K.clave_unica, K.clave_materia, K.clave_ciclo_escolar, K.periodo,
       CASE K.numero_oportunidad WHEN 1 THEN 1001 ELSE 1002 END, K.calificacion, 1, 2013, 102, 0, 2022, K.rpe_profesor, 1,
       K.calificacion, current_date, K.fecha_acta, K.fecha_entrega_calificaciones, 5002, K.clave_tipo_examen,
       K.numero_oportunidad, K.clave_grupo, K.rpe_profesor, K.numero_acta, K.estado_materia, K.numero_asistencias, 'seed',
       K.id_tipo_modalidad, K.mesregularizacion, K.id_modalidad_sd, K.clave_tipo_autorizacion, K.tipo_registro_kardex
FROM Kardex K
WHERE K.clave_unica = 100009 AND K.clave_materia = 1003;
