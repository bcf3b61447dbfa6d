-- Tablas que usan el programa y sus bibliotecas (SQL Server; el sustituto de stubs/ las crea en SQLite).

CREATE TABLE carreras (
    clave_carrera varchar(3) NOT NULL PRIMARY KEY,
    nombre varchar(100) NOT NULL
);

CREATE TABLE alumnos (
    clave_unica int NOT NULL PRIMARY KEY,
    nombre varchar(50) NOT NULL,
    apellido_paterno varchar(50) NOT NULL,
    apellido_materno varchar(50) NOT NULL,
    fotografia varbinary(8000) NULL
);

CREATE TABLE Alumnoscarreras (
    clave_unica int NOT NULL,
    clave_carrera varchar(3) NOT NULL,
    clave_plan_estudios int NOT NULL,
    generacion int NOT NULL,
    clave_grado char(1) NOT NULL,
    Activo bit NOT NULL,
    tipo_ingreso int NOT NULL,
    PRIMARY KEY (clave_unica, clave_carrera)
);

CREATE TABLE CICLOSESCOLARES (
    clave_ciclo_escolar char(9) NOT NULL,
    periodo char(2) NOT NULL,
    ciclo_meses varchar(40) NOT NULL,
    PRIMARY KEY (clave_ciclo_escolar, periodo)
);

CREATE TABLE materias (
    clave_materia int NOT NULL PRIMARY KEY,
    nombre varchar(100) NOT NULL
);

CREATE TABLE MateriasxPlanEstudio (
    clave_plan_estudios int NOT NULL,
    clave_carrera varchar(3) NOT NULL,
    clave_materia int NOT NULL,
    clave_tipo smallint NOT NULL,
    PRIMARY KEY (clave_plan_estudios, clave_carrera, clave_materia)
);

-- clave_materia se revalida por (cuenta como) clave_materia_revalidada.
CREATE TABLE revalidaciones (
    clave_materia int NOT NULL,
    clave_materia_revalidada int NOT NULL,
    PRIMARY KEY (clave_materia, clave_materia_revalidada)
);

CREATE TABLE profesores (
    rpe_profesor int NOT NULL PRIMARY KEY,
    nombre varchar(100) NOT NULL,
    fotografia varbinary(8000) NULL
);

-- nivel: nivel de taller en que se muestra el grupo; nivel_materia: nivel de la materia.
CREATE TABLE grupos_taller (
    clave_ciclo_escolar char(9) NOT NULL,
    periodo char(2) NOT NULL,
    clave_carrera varchar(3) NOT NULL,
    clave_materia int NOT NULL,
    clave_grupo char(3) NOT NULL,
    rpe_profesor int NOT NULL,
    nivel smallint NOT NULL,
    nivel_materia smallint NOT NULL,
    salon varchar(20) NOT NULL,
    capacidad smallint NOT NULL,
    capacidad_intermedia smallint NOT NULL,
    PRIMARY KEY (clave_ciclo_escolar, periodo, clave_materia, clave_grupo)
);

CREATE TABLE CupoActivoxNivelxCarrera (
    clave_carrera varchar(3) NOT NULL,
    nivel_materia smallint NOT NULL,
    cupo_total_activo bit NOT NULL,
    PRIMARY KEY (clave_carrera, nivel_materia)
);

CREATE TABLE modalidades_inscripcion (
    clave_ciclo_escolar char(9) NOT NULL,
    periodo char(2) NOT NULL,
    clave_carrera varchar(3) NOT NULL,
    id_tipo_modalidad smallint NOT NULL,
    PRIMARY KEY (clave_ciclo_escolar, periodo, clave_carrera)
);

-- Fecha y hora ("9.30") de inscripción de cada generación de una carrera.
CREATE TABLE fechas_inscripcion (
    clave_ciclo_escolar char(9) NOT NULL,
    periodo char(2) NOT NULL,
    clave_carrera varchar(3) NOT NULL,
    generacion int NOT NULL,
    fecha_inscripcion datetime NOT NULL,
    hora_inscripcion varchar(5) NOT NULL,
    PRIMARY KEY (clave_ciclo_escolar, periodo, clave_carrera, generacion)
);

CREATE TABLE inscripciones (
    clave_unica int NOT NULL,
    clave_ciclo_escolar char(9) NOT NULL,
    periodo char(2) NOT NULL,
    clave_materia int NOT NULL,
    clave_grupo varchar(3) NOT NULL,
    rpe_profesor int NOT NULL,
    nivel_materia smallint NOT NULL,
    clave_carrera_materia varchar(3) NOT NULL,
    num_oportunidad int NOT NULL,
    cadena_autoriza varchar(230) NULL,
    tipo_modalidad int NOT NULL,
    actualiza_inscrito int NOT NULL,
    clave_plan_estudios int NOT NULL,
    carrera char(3) NOT NULL,
    generacion int NOT NULL,
    usuario varchar(50) NULL,
    PRIMARY KEY (clave_unica, clave_ciclo_escolar, periodo, clave_materia)
);

CREATE TABLE kardex (
    clave_unica int NOT NULL,
    clave_materia int NOT NULL,
    clave_ciclo_escolar char(9) NOT NULL,
    periodo char(2) NOT NULL,
    estado_materia char(1) NOT NULL,
    numero_oportunidad smallint NOT NULL,
    clave_tipo_examen smallint NOT NULL,
    PRIMARY KEY (clave_unica, clave_materia, clave_ciclo_escolar, periodo)
);

-- Materias autorizadas a un alumno; con clave_materia_revalidada, la cursa en lugar de esa.
CREATE TABLE materias_autorizadas (
    clave_unica int NOT NULL,
    clave_materia int NOT NULL,
    clave_materia_revalidada int NULL,
    PRIMARY KEY (clave_unica, clave_materia)
);
